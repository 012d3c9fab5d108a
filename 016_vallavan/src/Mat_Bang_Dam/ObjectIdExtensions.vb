' Extension helpers for AutoCAD ObjectIds: they parse hex handle strings into ids, merge, filter
' and convert between List(Of ObjectId), ObjectIdCollection and arrays, and copy, transform,
' erase, measure, zoom to and preselect entities. The database each method uses depends on the
' method. GetObjectId falls back to the working database, Duplicate uses the active document's
' database, and Delete uses the database of the ids themselves. Each method that touches the
' database opens and commits its own transaction, except the Delete overload that takes the
' caller's transaction. Copying goes through CopyMove or Mirror, then Duplicate, which deep-clones
' and then applies a matrix to the clones.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module ObjectIdExtensions

    <System.Runtime.CompilerServices.Extension>
    Function GetObjectIdCollection(strs As String, Optional _db As Database = Nothing) As List(Of ObjectId)
        Dim db As Database = If(_db, HostApplicationServices.WorkingDatabase)
        Dim ids As List(Of ObjectId) = New List(Of ObjectId)()

        For Each asm In strs.SplitDefault
            Dim id = asm.GetObjectId(db)
            If id <> ObjectId.Null Then
                ids.Add(id)
            End If
        Next

        Return ids
    End Function

    <System.Runtime.CompilerServices.Extension>
    Function GetObjectId(str As String, Optional _db As Database = Nothing) As ObjectId
        ' This gives TryGetObjectId a ByRef target. The function result doubles as the out value
        ' on a successful lookup.
        GetObjectId = New ObjectId

        Try
            ' With no database passed and no host services, WorkingDatabase cannot be read, so the
            ' method returns Null before trying.
            If _db Is Nothing AndAlso HostApplicationServices.Current Is Nothing Then
                Return ObjectId.Null
            End If

            Dim db As Database = If(_db, HostApplicationServices.WorkingDatabase)

            If db IsNot Nothing Then
                If str <> "" AndAlso str <> "0" Then
                    ' Text that is not hex, or is too long for 64 bits, throws here. The Catch
                    ' below reports the message through EDs.Princ and the method returns Null.
                    Dim lval As Long = Convert.ToInt64(str, 16)

                    ' Convert.ToInt64 with base 16 reads a 16-digit value with the top bit set as
                    ' negative, so "FFFFFFFFFFFFFFFF" gives -1 and skips the lookup. "1A" gives 26
                    ' and is looked up as Handle(26).
                    If lval > 0 Then
                        Dim h As Handle = New Handle(lval)

                        If db.TryGetObjectId(h, GetObjectId) = True Then
                            Return GetObjectId
                        Else
                            Return ObjectId.Null
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            EDs.Princ("GetObjectId: " & ex.Message)
        End Try

        Return ObjectId.Null
    End Function

    <System.Runtime.CompilerServices.Extension>
    Sub AddIfs(ids As List(Of ObjectId), ParamArray thatiss() As ObjectId)
        For Each id In thatiss
            If id <> ObjectId.Null AndAlso id.IsErased = False AndAlso ids.Contains(id) = False Then
                ids.Add(id)
            End If
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Sub AddIfs(ids As List(Of ObjectId), thatiss As IEnumerable(Of ObjectId))
        For Each id In thatiss
            If id <> ObjectId.Null AndAlso id.IsErased = False AndAlso ids.Contains(id) = False Then
                ids.Add(id)
            End If
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function EntLast(ed As Editor) As ObjectId
        ' SelectLast returns the most recently added entity. Only its first id is returned, and
        ' Null is returned whenever the prompt status is not OK.
        Dim res = ed.SelectLast()
        If res.Status = PromptStatus.OK Then
            Return res.Value(0).ObjectId
        End If
        Return ObjectId.Null
    End Function

    Public Function EntLast() As ObjectId
        ' Same as the Editor overload, but it asks EDs.ED() for the editor.
        Dim res = EDs.ED().SelectLast()
        If res.Status = PromptStatus.OK Then
            Return res.Value(0).ObjectId
        End If
        Return ObjectId.Null
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Mirror(ids As List(Of ObjectId), p1 As Point3d, p2 As Point3d) As List(Of ObjectId)
        ' Mirroring works on copies. The originals stay in place and the returned list holds the
        ' reflected clones from Duplicate.
        Return ids.ToCollection.Duplicate(Matrix3d.Mirroring(New Line3d(p1, p2))).ToList
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Mirror(ids As ObjectId, p1 As Point3d, p2 As Point3d) As List(Of ObjectId)
        Return ids.ToCollection.Duplicate(Matrix3d.Mirroring(New Line3d(p1, p2))).ToList
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CopyMove(ids As List(Of ObjectId), v As Vector3d) As List(Of ObjectId)
        ' The vector is split into its components and passed to the ObjectIdCollection overload,
        ' which rebuilds it. The result lists the displaced copies, and the originals are not
        ' moved.
        Return ids.ToCollection.CopyMove(v.X, v.Y, v.Z).ToList
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CopyMove(ids As List(Of ObjectId), Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0) As List(Of ObjectId)
        Return ids.ToCollection.CopyMove(x, y, z).ToList
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CopyMove(ids As ObjectIdCollection, Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0) As ObjectIdCollection
        Return ids.CopyMove(New Vector3d(x, y, z))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CopyMove(ids As ObjectIdCollection, v3d As Vector3d) As ObjectIdCollection
        ' A pure translation matrix, so each clone keeps its size and orientation and is only
        ' shifted by v3d.
        Return ids.Duplicate(Matrix3d.Displacement(v3d))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Duplicate(ids As ObjectIdCollection, m3d As Matrix3d) As ObjectIdCollection
        Duplicate = New ObjectIdCollection

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction

            'copy
            Dim map As New IdMapping
            ' With deferTranslation False, cloning and reference translation both finish inside
            ' this call. The mapping then holds primary pairs for the requested ids and secondary
            ' pairs for objects cloned along with them.
            db.DeepCloneObjects(ids, db.CurrentSpaceId, map, False)

            For Each id In map

                Dim idpair As IdPair = id

                ' Only primary clones are transformed and returned. Secondary clones come along
                ' with their owners and are not handled separately.
                If idpair.IsPrimary Then
                    If idpair.IsCloned Then
                        Dim ent As Entity = TryCast(tr.GetObject(idpair.Value, OpenMode.ForWrite, False), Entity)
                        ent.TransformBy(m3d)
                        Duplicate.Add(idpair.Value)
                    End If
                End If
            Next

            ' The commit keeps the transforms. Disposing the transaction without it would abort
            ' the transaction.
            tr.Commit()

        End Using

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Duplicate(ids As ObjectId, m3d As Matrix3d) As ObjectIdCollection
        Return Duplicate(ids.ToCollection, m3d)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Remove(ids As ObjectIdCollection, ParamArray thatids() As ObjectIdCollection) As ObjectIdCollection
        Dim ret As New ObjectIdCollection

        ret.Add((From id As ObjectId In ids.ToArray Where (thatids.Any(Function(x1) x1.Contains(id)) = False)))

        Return ret
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub TransformBy(ids As ObjectIdCollection, m3d As Matrix3d)

        ' The working database is used for every id. An id that fails to open, or is not an
        ' Entity, is passed over by the empty Catch, while the rest are still transformed and
        ' committed.
        If ids Is Nothing OrElse ids.Count = 0 Then Return

        Dim db As Database = HostApplicationServices.WorkingDatabase

        Using tr As Transaction = db.TransactionManager.StartTransaction()

            For Each id As ObjectId In ids

                Try
                    Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)

                    ent.TransformBy(m3d)
                Catch

                End Try
            Next

            tr.Commit()

        End Using

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddIfs(ids As ObjectIdCollection, id2 As IEnumerable(Of ObjectId))
        For Each id In id2
            If id <> ObjectId.Null AndAlso Not ids.Contains(id) Then
                ids.Add(id)
            End If
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddIfs(ids As ObjectIdCollection, ParamArray id2() As ObjectId)
        For Each id In id2
            If id <> ObjectId.Null AndAlso Not ids.Contains(id) Then
                ids.Add(id)
            End If
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddIfs(ids As ObjectIdCollection, id As ObjectId)
        If id <> ObjectId.Null AndAlso Not ids.Contains(id) Then
            ids.Add(id)
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddToGroup(id As ObjectId, grid As ObjectId)
        ' Inserting at index 0 places the id at the front of the group's entity order rather than
        ' the end. grid must open as a Group.
        If grid = ObjectId.Null OrElse id = ObjectId.Null Then Return

        Dim db As Database = HostApplicationServices.WorkingDatabase

        Using tr As Transaction = db.TransactionManager.StartTransaction

            Dim grp As Group = TryCast(tr.GetObject(grid, OpenMode.ForWrite), Group)

            grp.InsertAt(0, id)

            tr.Commit()

        End Using

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function Last(ids As ObjectIdCollection) As ObjectId
        ' This expects at least one id, since an empty collection gives index -1.
        Return ids(ids.Count - 1)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub Swap(ids As ObjectIdCollection, i As Integer, j As Integer)
        ' The swap does nothing when either index is at or past Count. For example, with a count
        ' of 3, (0,2) swaps the ends and (0,3) leaves the collection unchanged.
        If ids IsNot Nothing AndAlso ids.Count > Math.Max(i, j) Then
            Dim objtmp As ObjectId = ids(i)
            ids(i) = ids(j)
            ids(j) = objtmp
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(ids As ObjectIdCollection, o As IEnumerable(Of ObjectId))
        For Each id In o
            ids.Add(id)
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(ids As List(Of ObjectId), o As ObjectIdCollection)
        For Each id In o
            ids.Add(id)
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(ids As ObjectIdCollection, o As ObjectIdCollection)
        For Each id In o
            ids.Add(id)
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function Skip(ids As ObjectIdCollection, o As ObjectIdCollection) As ObjectIdCollection
        Skip = New ObjectIdCollection

        For Each id In ids
            If o.Contains(id) = False Then
                Skip.Add(id)
            End If
        Next

        Return Skip
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Skip(ids As ObjectIdCollection, o As ObjectId) As ObjectIdCollection
        ' The copy is made first so that removing o does not change the caller's collection.
        Dim idss As ObjectIdCollection = New ObjectIdCollection(ids.ToArray)
        idss.Remove(o)
        Return idss
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(ids As ObjectIdCollection, dbs As DBObjectCollection)
        If dbs Is Nothing OrElse dbs.Count = 0 Then
            Return
        End If

        For Each ent As DBObject In dbs
            ' Objects not yet added to a database have a Null ObjectId and are left out.
            If ent.ObjectId <> ObjectId.Null Then
                ids.Add(ent.ObjectId)
            End If
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(ids As ObjectIdCollection, dbs As IEnumerable(Of DBObject))
        ids.Add(dbs.ToCollection)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function ToArray(ids As ObjectIdCollection) As ObjectId()
        ' Copies in enumeration order, because the collection has no direct array conversion used
        ' here.
        Dim lst As New List(Of ObjectId)

        For Each id In ids
            lst.Add(id)
        Next

        Return lst.ToArray
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToList(ids As ObjectIdCollection) As List(Of ObjectId)

        ToList = New List(Of ObjectId)

        For Each id In ids
            ToList.Add(id)
        Next

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToCollection(ids As IEnumerable(Of ObjectId)) As ObjectIdCollection
        ToCollection = New ObjectIdCollection
        ' This calls the Add(ObjectIdCollection, IEnumerable) overload above, so Null ids and
        ' duplicates pass through unchanged.
        ToCollection.Add(ids)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetImpiled(id As ObjectId)
        ' Unlike the collection overloads, the single id goes to SetImpliedSelection without a
        ' Null or erased check.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ed.SetImpliedSelection({id})
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function ToCollection(id As ObjectId) As ObjectIdCollection
        Return New ObjectIdCollection From {id}
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetImpiled(_ids As ObjectIdCollection)
        ' Null and erased ids are removed first. If none are left, the current pickfirst selection
        ' is left as it was.
        Dim ids() As ObjectId = _ids.ToArray.Where(Function(x) x <> ObjectId.Null AndAlso Not x.IsErased).ToArray

        If ids.Length = 0 Then Return

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ed.SetImpliedSelection(ids)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetImpiled(_ids As IEnumerable(Of ObjectId))
        Dim ids() As ObjectId = _ids.ToArray.Where(Function(x) x <> ObjectId.Null AndAlso Not x.IsErased).ToArray

        If ids.Length = 0 Then Return

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ed.SetImpliedSelection(ids)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function GetExtent(ids As ObjectIdCollection) As Extents3d

        GetExtent = New Extents3d
        Dim found As Boolean = False

        Dim db As Database = HostApplicationServices.WorkingDatabase

        Using tr As Transaction = db.TransactionManager.StartTransaction

            For Each id In ids

                Dim ent As DBObject = tr.GetObject(id, OpenMode.ForRead)

                If ent Is Nothing OrElse TryCast(ent, Entity) Is Nothing Then
                    Continue For
                End If

                Dim drable As Entity = TryCast(ent, Entity)

                If drable Is Nothing OrElse drable.Bounds Is Nothing Then
                    Continue For
                End If

                ' The first bounds start the box, so the empty extents' origin is not taken in.
                If found Then GetExtent.AddExtents(drable.Bounds.Value) Else GetExtent = drable.Bounds.Value
                found = True

            Next

            tr.Commit()

        End Using

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetExtent(i As ObjectId) As Extents3d
        GetExtent = New Extents3d

        Dim db As Database = HostApplicationServices.WorkingDatabase

        Using tr As Transaction = db.TransactionManager.StartTransaction

            Dim ent As DBObject = tr.GetObject(i, OpenMode.ForRead)

            If ent IsNot Nothing Then
                Dim drable As Entity = TryCast(ent, Entity)

                If drable IsNot Nothing AndAlso drable.Bounds IsNot Nothing Then
                    GetExtent = drable.Bounds.Value
                End If
            End If

            tr.Commit()

        End Using

    End Function

    <System.Runtime.CompilerServices.Extension>
    Private Sub ZoomWin(min As Point3d, max As Point3d)

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim p1 As Point2d = New Point2d(min.X, min.Y)

        Dim p2 As Point2d = New Point2d(max.X, max.Y)

        Dim view As ViewTableRecord = New ViewTableRecord

        view.CenterPoint = p1 + ((p2 - p1) / 2.0)

        view.Height = p2.Y - p1.Y

        view.Width = p2.X - p1.X

        ed.SetCurrentView(view)

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub ZoomTo(ids As ObjectIdCollection)

        ' The whole collection is measured as one box, so the zoom frames all the bounded entities
        ' together.
        Dim ext As Extents3d = GetExtent(ids)

        ZoomWin(ext.MinPoint, ext.MaxPoint)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub ZoomTo(id As ObjectId)

        Dim ext As Extents3d = GetExtent(id)

        ZoomWin(ext.MinPoint, ext.MaxPoint)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Delete(idss As List(Of ObjectIdCollection))

        ' Each inner collection is erased and committed in its own transaction.
        For Each ids In idss
            Delete(ids)
        Next

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Delete(ids As IEnumerable(Of ObjectId))
        Delete(ids.ToCollection)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Delete(ids As ObjectIdCollection)
        If ids Is Nothing OrElse ids.Count < 1 Then Return

        ' The first id's database is used for the whole collection, so all ids are expected to
        ' share that database.
        Using tr As Transaction = ids(0).Database.TransactionManager.StartTransaction()

            For Each id In ids

                Try
                    ' openErased True opens already-erased objects without throwing, and
                    ' forceOpenOnLockedLayer True lets entities on locked layers be erased. A
                    ' failure on one id is written out through EDs.WriteLine and does not stop the
                    ' others.
                    Dim dbo As DBObject = tr.GetObject(id, OpenMode.ForWrite, False, True)

                    dbo.Erase(True)
                Catch ex As Exception
                    EDs.WriteLine("Delete ex=" & ex.ToString)
                End Try

            Next

            tr.Commit()

        End Using

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Delete(id As ObjectId)
        If id = ObjectId.Null Then Return

        Using tr As Transaction = id.Database.TransactionManager.StartTransaction()

            Try
                ' Any failure, such as an id that cannot be opened, is swallowed. The transaction
                ' still commits.
                Dim dbo As DBObject = tr.GetObject(id, OpenMode.ForWrite, False, True)

                dbo.Erase(True)
            Catch
            End Try

            tr.Commit()

        End Using

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub Delete(id As ObjectId, tr As Transaction)
        If id = ObjectId.Null Then Return

        Dim dbo As DBObject = tr.GetObject(id, OpenMode.ForWrite, False, True)

        dbo.Erase(True)
    End Sub

End Module
End Namespace
