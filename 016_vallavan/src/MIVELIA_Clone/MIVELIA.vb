Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace MIVELIA_Clone
Partial Module MIVELIA
    ''' <summary>
    ''' Clone an object.
    ''' </summary>
    ''' <param name="id">An object Id to clone.</param>
    Public Function Clone(id As ObjectId) As DBObject
        Dim clonedObject As DBObject = Nothing

        ' The transaction runs on the id's own database, so id must not be null.
        Using tr = id.Database.TransactionManager.StartTransaction()
            Dim obj As DBObject = tr.GetObject(id, OpenMode.ForRead)
            ' TryCast gives Nothing instead of throwing if the clone is not a DBObject.
            clonedObject = TryCast(obj.Clone(), DBObject)
            tr.Commit()
        End Using

        Return clonedObject
    End Function

    ''' <summary>
    ''' Clones ObjectIds and returns clones of type T.
    ''' </summary>
    ''' <param name="ids">An enumarable of object Ids to clone.</param>
    ''' <param name="predicate">An optional filter.</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Clone(Of T As DBObject)(ByVal ids As IEnumerable(Of ObjectId), Optional predicate As Func(Of T, Boolean) = Nothing) As List(Of T)
        ' An empty input returns early, before FirstOrDefault would be dereferenced.
        If ids.Count = 0 Then Return New List(Of T)
        Dim clonedObjects As New List(Of T)

        ' One transaction from the first id's database serves every id.
        Using tr = ids.FirstOrDefault.Database.TransactionManager.StartTransaction
            clonedObjects = Clone(Of T)(ids, tr, predicate)
            tr.Commit()
        End Using

        ' With a predicate, the returned list is filtered by it here.
        Return If(predicate Is Nothing, clonedObjects, clonedObjects.Where(predicate).ToList)
    End Function


End Module
End Namespace
