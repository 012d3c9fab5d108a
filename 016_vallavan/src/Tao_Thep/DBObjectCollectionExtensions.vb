' Extension methods for AutoCAD objects: adding new entities to the current space, filtering and
' converting DBObjectCollection, moving and rotating in-memory entities, replacing text, measuring
' extents and cloning objects out of the database. The one-argument ToDatabase locks the document,
' opens a transaction on the current space and hands off to the transaction-taking overloads,
' which commit nothing themselves. Move, Rotate and TransformBy change objects in place, so they
' are normally applied to detached objects (for example from Clone) before ToDatabase. The Clone
' overloads each open and commit their own short read transaction on the working database.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Tao_Thep

    Module DBObjectCollectionExtensions
        <Extension()>
        Public Function ToDatabase(Of T As DBObject)(dbs As IEnumerable(Of T), Optional color As Integer = -1) As ObjectIdCollection
            Dim doc As Document = Curs.Document
            Dim result As New ObjectIdCollection
            ' Count on an IEnumerable enumerates the sequence, and empty input returns an empty
            ' collection before any lock or transaction is taken.
            If dbs.Count = 0 Then Return result
            Dim db As Database = HostApplicationServices.WorkingDatabase
            Using doc.LockDocument
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    ' CurrentSpaceId is the block record the user is working in (model space or
                    ' the active layout), so new entities appear there.
                    Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    result = ToDatabase(dbs, tr, btr, color)
                    ' Without Commit, disposing the transaction would abort it and discard the
                    ' appended entities.
                    tr.Commit()
                End Using
            End Using
            Return result
        End Function
        <Extension()>
        Public Function ToDatabase(Of T As DBObject)(dbs As IEnumerable(Of T), tr As Transaction, btr As BlockTableRecord, Optional color As Integer = -1) As ObjectIdCollection
            ' The typed sequence is first copied into a DBObjectCollection so that a single loop
            ' handles both input kinds.
            Return ToDatabase(ToCollection(dbs), tr, btr, color)
        End Function
        <Extension()>
        Public Function ToDatabase(dbs As DBObjectCollection, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = -1) As ObjectIdCollection
            Dim result As New ObjectIdCollection
            If dbs.Count = 0 Then Return result
            For Each db As DBObject In dbs
                ' Only entities not yet in a database (ObjectId is Null) are appended, and
                ' Nothing, non-entities and already-added objects are skipped. The result can
                ' therefore be shorter than the input, and a second call with the same objects
                ' adds nothing.
                If Not db Is Nothing AndAlso (TypeOf (db) Is Entity) AndAlso (DirectCast(db, Entity).ObjectId = ObjectId.Null) Then
                    Dim ent As Entity = DirectCast(db, Entity)
                    ' 0 is ByBlock, 256 is ByLayer and 1–255 are palette colours, while the
                    ' default -1 or any other value leaves the colour alone.
                    If color >= 0 AndAlso color <= 256 Then ent.ColorIndex = color
                    ' AppendEntity must come before AddNewlyCreatedDBObject so the transaction
                    ' tracks an object that already belongs to the block.
                    result.Add(btr.AppendEntity(ent))
                    tr.AddNewlyCreatedDBObject(ent, True)
                End If
            Next
            Return result
        End Function
        <Extension()>
        Public Function FirstOrDefault(Of T)(dbs As DBObjectCollection) As T
            Dim arr = dbs.ToArray
            Return arr.Where(Function(x) TypeOf x Is T).Cast(Of T).FirstOrDefault
        End Function
        <Extension()>
        Public Function Where(Of T)(dbs As DBObjectCollection) As IEnumerable(Of T)
            Dim arr = dbs.ToArray
            Return arr.Where(Function(x) TypeOf x Is T).Cast(Of T)
        End Function
        <Extension()>
        Public Function Where(dbs As DBObjectCollection, tp As Type) As DBObjectCollection
            ' Unlike Where(Of T), this compares exact runtime types, so asking for Curve returns
            ' no Line objects.
            Return dbs.ToArray.Where(Function(x) x.GetType Is tp).ToCollection
        End Function
        <Extension()>
        Public Sub Replace(dbs As DBObjectCollection, ParamArray strs As String())
            For Each ent In dbs
                Dim dbt As DBText = TryCast(ent, DBText)
                If dbt IsNot Nothing Then
                    Dim txt As String = dbt.TextString
                    ' The strings are read as (old, new) pairs, so an even count is required.
                    ' Pairs apply in order: with strs = "A","B","B","C", the text "A" becomes "B"
                    ' and then "C".
                    For i As Integer = 0 To strs.Length - 1 Step 2
                        txt = txt.Replace(strs(i), strs(i + 1))
                    Next
                    dbt.TextString = txt
                End If
            Next
        End Sub
        <Extension()>
        Public Sub SwapTextstring(dbs As DBObjectCollection, txt1 As String, txt2 As String)
            ' This is a three-step swap through a placeholder token. For txt1 = "L" and txt2 =
            ' "R", "L-R" becomes "SWApTextDBS123-R", then "SWApTextDBS123-L", then "R-L".
            dbs.Replace(txt1, "SWApTextDBS123")
            dbs.Replace(txt2, txt1)
            dbs.Replace("SWApTextDBS123", txt2)
        End Sub

        <Extension()>
        Public Function Height(d As DBObject) As Double
            ' An object without bounds reports 0. The value is the world-Y span of its
            ' axis-aligned box.
            If Not d.Bounds.HasValue Then Return 0
            Dim bnd = d.Bounds.Value
            Return bnd.MaxPoint.Y - bnd.MinPoint.Y
        End Function
        <Extension()>
        Public Function Width(d As DBObject) As Double
            If Not d.Bounds.HasValue Then Return 0
            Dim bnd = d.Bounds.Value
            Return bnd.MaxPoint.X - bnd.MinPoint.X
        End Function
        ''' <summary>
        ''' Four copies are produced: a clone under m3d; a clone under mflip then m3d; a clone of
        ''' the original after mflip025, again under mflip then m3d; and finally the original
        ''' itself, after mflip025 and m3d. The original d is therefore modified and reused. Each id
        ''' returned by Ents.ToDatabase is collected, and non-entities yield an empty collection.
        ''' </summary>
        <Extension()> Public Function Mirror(d As DBObject, m3d As Matrix3d, mflip As Matrix3d, mflip025 As Matrix3d) As ObjectIdCollection
            Dim result As New ObjectIdCollection
            Dim ent As Entity = TryCast(d, Entity)
            If ent IsNot Nothing Then
                Dim ent1 As Entity = TryCast(ent.Clone, Entity)
                ent1.TransformBy(m3d)
                result.Add(Ents.ToDatabase(ent1, Nothing, Nothing))

                ent1 = TryCast(ent.Clone, Entity)
                ent1.TransformBy(mflip)
                ent1.TransformBy(m3d)
                result.Add(Ents.ToDatabase(ent1, Nothing, Nothing))

                ent.TransformBy(mflip025)
                ent1 = TryCast(ent.Clone, Entity)
                ent1.TransformBy(mflip)
                ent1.TransformBy(m3d)
                result.Add(Ents.ToDatabase(ent1, Nothing, Nothing))

                ent.TransformBy(m3d)
                result.Add(Ents.ToDatabase(ent, Nothing, Nothing))
            End If
            Return result
        End Function
        <Extension()> Public Function Mirror(d As DBObject, mflip As Matrix3d, m3d As Matrix3d) As ObjectIdCollection
            Dim result As New ObjectIdCollection
            Dim ent As Entity = TryCast(d, Entity)
            If ent IsNot Nothing Then
                ' The clone is taken before the original is transformed, so it still starts from
                ' the untouched geometry.
                Dim ent1 As Entity = TryCast(ent.Clone, Entity)
                ent.TransformBy(m3d)
                result.Add(Ents.ToDatabase(ent, Nothing, Nothing))

                ' mflip is applied before m3d, so the flip acts in the object's original position.
                ent1.TransformBy(mflip)
                ent1.TransformBy(m3d)
                result.Add(Ents.ToDatabase(ent1, Nothing, Nothing))
            End If
            Return result
        End Function
        <Extension()> Public Function GetIntersect(p1 As Point3d, p2 As Point3d, p3 As Point3d, p4 As Point3d) As Point3d
            Dim ln1 As New Line3d(p1, p2)
            Dim ln2 As New Line3d(p3, p4)
            ' Both lines are unbounded, and IntersectWith returns no array when they do not meet,
            ' so the points must define coplanar, non-parallel lines.
            Return ln1.IntersectWith(ln2)(0)
        End Function
        <Extension()>
        Public Function ToCollection(dbs As IEnumerable(Of DBObject)) As DBObjectCollection
            If dbs.Count <= 0 Then
                Return New DBObjectCollection
            Else
                Dim result As New DBObjectCollection
                ' The items are copied in order through this module's Add extension.
                result.Add(dbs.ToArray)
                Return result
            End If
        End Function
        <Extension()>
        Public Function Last(dbs As DBObjectCollection) As DBObject
            ' The collection must be non-empty, because index -1 is out of range.
            Return dbs(dbs.Count - 1)
        End Function
        <Extension()>
        Public Sub Move(dbs As DBObjectCollection, x As Double, Optional y As Double = 0, Optional z As Double = 0)
            Dim v3d As New Vector3d(x, y, z)
            dbs.Move(v3d)
        End Sub
        <Extension()>
        Public Sub Move(dbs As DBObjectCollection, p1 As Point3d, p2 As Point3d)
            Dim v3d As Vector3d = p1.GetVectorTo(p2)
            ' Displacements shorter than 1e-8 are skipped. The Point3d overload below has no such
            ' check and treats the point as a vector from the origin, so (5,0,0) moves everything
            ' 5 units along X.
            If v3d.Length < 0.00000001 Then Return
            dbs.TransformBy(Matrix3d.Displacement(v3d))
        End Sub
        <Extension()>
        Public Sub Move(dbs As DBObjectCollection, v3d As Vector3d)
            If v3d.Length < 0.00000001 Then Return
            dbs.TransformBy(Matrix3d.Displacement(v3d))
        End Sub
        <Extension()>
        Public Sub Move(dbs As DBObjectCollection, v3d As Point3d)
            dbs.TransformBy(Matrix3d.Displacement(v3d.GetAsVector))
        End Sub
        <Extension()>
        Public Sub Rotate(dbs As DBObjectCollection, pt As Point3d, angle As Double)
            ' The angle is in radians, turning counter-clockwise about a Z-parallel axis through
            ' pt.
            dbs.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, pt))
        End Sub
        <Extension()>
        Public Sub TransformBy(dbs As DBObjectCollection, m3d As Matrix3d)
            ' Each element is cast to Entity, so a collection holding any non-entity throws
            ' InvalidCastException. SetLayer has the same requirement.
            For Each item As Entity In dbs
                item.TransformBy(m3d)
            Next
        End Sub
        <Extension()>
        Public Sub SetLayer(dbs As DBObjectCollection, la As String)
            For Each item As Entity In dbs
                Tbls.SetLayer(item, la)
            Next
        End Sub
        <Extension()>
        Public Function Clone(dbs As DBObjectCollection) As DBObjectCollection
            Dim result As New DBObjectCollection
            For Each db As DBObject In dbs
                ' The clones are detached from any database, and their Null ObjectId is what lets
                ' ToDatabase append them.
                result.Add(TryCast(db.Clone, DBObject))
            Next
            Return result
        End Function
        <Extension()>
        Public Function IDS(ss As SelectionSet) As ObjectIdCollection
            If ss Is Nothing Then Return New ObjectIdCollection
            ' Only a Nothing argument is handled. For a PromptSelectionResult, callers check
            ' Status first, because Value is Nothing when the prompt did not succeed.
            Return New ObjectIdCollection(ss.GetObjectIds)
        End Function
        <Extension()>
        Public Function IDS(ss As PromptSelectionResult) As ObjectIdCollection
            If ss Is Nothing Then Return New ObjectIdCollection
            Return New ObjectIdCollection(ss.Value.GetObjectIds)
        End Function
        <Extension()>
        Public Sub Add(dbs As DBObjectCollection, ParamArray prs() As DBObject)
            For Each pr In prs
                dbs.Add(pr)
            Next
        End Sub
        <Extension()>
        Public Sub Add(dbs As DBObjectCollection, prs As IEnumerable(Of DBObject))
            For Each pr In prs
                ' This overload drops Nothing items, while the ParamArray overload above adds
                ' items exactly as given.
                If pr IsNot Nothing Then dbs.Add(pr)
            Next
        End Sub
        <Extension()>
        Public Function GetExtents(dbs As IEnumerable(Of Entity)) As Extents3d
            Dim result As New Extents3d
            ' The first bounds replace the default extents rather than being merged with them, so
            ' the origin is not pulled into the box. Empty input returns the default Extents3d,
            ' and entities whose Bounds throw are ignored.
            Dim hasAny As Boolean = False
            For Each item As DBObject In dbs
                Try
                    Dim ent As Entity = TryCast(item, Entity)
                    If ent IsNot Nothing AndAlso ent.Bounds.HasValue Then
                        If hasAny Then
                            result.AddExtents(ent.Bounds.Value)
                        Else
                            result = ent.Bounds.Value
                            hasAny = True
                        End If
                    End If
                Catch
                End Try
            Next
            Return result
        End Function
        <Extension()>
        Public Function GetExtents(dbs As DBObjectCollection) As Extents3d
            ' OfType drops non-entities, so this overload is not subject to the cast failure in
            ' TransformBy.
            Return GetExtents(dbs.OfType(Of Entity)())
        End Function
        <Extension()>
        Public Function LonelyPoints(dbs As DBObjectCollection, Optional tol As Double = 0.001) As Point3dCollection
            Dim result As New List(Of Point3d)
            Dim allPoint As New List(Of Point3d)
            ' Every element must be a Curve, because the loop variable casts each item.
            For Each cur As Curve In dbs
                allPoint.Add(cur.StartPoint)
                allPoint.Add(cur.EndPoint)
            Next
            For Each item In allPoint
                ' Each point is compared with all endpoints, itself included, so a count of 1
                ' means no other endpoint lies within tol. For lines (0,0)-(1,0) and (1,0)-(2,0),
                ' only (0,0) and (2,0) are returned. A closed curve's start and end coincide, so
                ' neither is returned. The check is quadratic in the number of curves.
                If allPoint.Where(Function(x) x.DistanceTo(item) < tol).Count <= 1 Then
                    result.Add(item)
                End If
            Next
            Return Coords.ToCollection(result)
        End Function
        <Extension()>
        Public Function Explode(dbs As DBObjectCollection) As DBObjectCollection
            Dim result As New DBObjectCollection
            For Each item As DBObject In dbs
                ' Nothing and non-entity items are skipped rather than passed to Ents.Explode.
                If item Is Nothing Then Continue For
                Dim ent As Entity = TryCast(item, Entity)
                If ent Is Nothing Then Continue For
                result.Add(Ents.Explode(ent))
            Next
            Return result
        End Function
        ''' <summary>
        ''' dbs to array
        ''' </summary>
        <Extension()>
        Public Function ToArray(dbs As DBObjectCollection) As DBObject()
            Dim result As New List(Of DBObject)
            For Each item As DBObject In dbs
                result.Add(item)
            Next
            Return result.ToArray
        End Function
        <Extension()>
        Public Function ToList(dbs As DBObjectCollection) As List(Of DBObject)
            Dim result As New List(Of DBObject)
            For Each item As DBObject In dbs
                result.Add(item)
            Next
            Return result
        End Function
        ''' <summary>
        ''' Skip DBobject
        ''' </summary>
        <Extension()>
        Public Function Skip(dbs As DBObjectCollection, ParamArray ds() As DBObject) As DBObjectCollection
            Dim result As New DBObjectCollection
            For Each item As DBObject In dbs
                ' The result holds the same object references as dbs, not copies. An empty or
                ' missing ds returns every item.
                If ds IsNot Nothing AndAlso ds.Length <> 0 AndAlso ds.Contains(item) Then Continue For
                result.Add(item)
            Next
            Return result
        End Function
        <Extension()>
        Public Function ToList(Of T As DBObject)(dbs As DBObjectCollection, Optional predicate As Func(Of T, Boolean) = Nothing) As List(Of T)
            Dim result As New List(Of T)
            For Each item In dbs
                ' TryCast filters by type first, and the optional predicate then runs only on the
                ' matching items.
                Dim obj As T = TryCast(item, T)
                If obj IsNot Nothing Then result.Add(obj)
            Next
            If predicate Is Nothing Then
                Return result
            Else
                Return result.Where(predicate).ToList
            End If
        End Function
        ''' <summary>
        ''' List Of DBCOllection to DBCollection
        ''' </summary>
        <Extension()>
        Public Function ToCollection(dbs As List(Of DBObjectCollection)) As DBObjectCollection
            Dim result As New DBObjectCollection
            For Each item In dbs
                ' Each inner collection is flattened into the result in list order, with Nothing
                ' items dropped by the IEnumerable Add overload.
                result.Add(item)
            Next
            Return result
        End Function
        ''' <summary>
        ''' swap two DBObject in collection
        ''' </summary>
        <Extension()>
        Public Sub Swap(dbs As DBObjectCollection, i As Integer, j As Integer)
            ' Both indices must be in range. The objects exchange positions and are not copied.
            Dim tmp = dbs(i)
            dbs(i) = dbs(j)
            dbs(j) = tmp
        End Sub

        ''' <summary>
        ''' Clone enity
        ''' </summary>
        <Extension()>
        Public Function Clone(id As ObjectId) As DBObject
            Dim ent As DBObject = Nothing

            ' The transaction only reads. The clone it returns is detached from the database, and
            ' an invalid id throws from GetObject.
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim db As DBObject = tr.GetObject(id, OpenMode.ForRead)
                ent = TryCast(db.Clone, DBObject)
                tr.Commit()
            End Using
            Return ent
        End Function
        <Extension()>
        Public Function Clone(ss As SelectionSet) As DBObjectCollection
            ' A Nothing selection set gives an empty id collection through IDS, and therefore an
            ' empty result.
            Return Clone(ss.IDS)
        End Function
        <Extension()>
        Public Function Clone(ids As ObjectIdCollection) As DBObjectCollection
            Dim result As New DBObjectCollection
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                ' The clones keep the order of ids, and all of them are made inside one
                ' transaction.
                For Each id As ObjectId In ids
                    Dim db As DBObject = tr.GetObject(id, OpenMode.ForRead)
                    result.Add(TryCast(db.Clone, DBObject))
                Next
                tr.Commit()
            End Using
            Return result
        End Function

    End Module

End Namespace
