' Helpers for AutoCAD groups in the working database: copying a group's members, measuring a
' group's extents, finding the groups an entity belongs to, and building a new group around a set
' of entities. GroupIdsFromEntity finds membership through the entity's persistent reactors, and
' GroupId narrows that to the first match. GroupClone, GroupIdsFromEntity and Group each open and
' commit their own transaction. GetGroupExtents opens members through ObjectId.GetObject, so it
' needs a transaction that the caller already has open.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Mat_Bang_Dam
Public Module Groups
    ''' <summary>
    ''' The clones are in-memory copies of read-only members and are not added to any database, so
    ''' the caller decides whether to append or dispose them.
    ''' </summary>
    Public Function GroupClone(objectId As ObjectId) As DBObjectCollection
        Dim clones As New DBObjectCollection()
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim grp As Autodesk.AutoCAD.DatabaseServices.Group = TryCast(tr.GetObject(objectId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Group)
            For Each entId As ObjectId In grp.GetAllEntityIds()
                clones.Add(TryCast(tr.GetObject(entId, OpenMode.ForRead).Clone(), DBObject))
            Next
            tr.Commit()
        End Using
        Return clones
    End Function

    Public Function GetGroupExtents(grp As Autodesk.AutoCAD.DatabaseServices.Group) As Extents3d
        Dim ext As Extents3d
        ' Bounds reported by the group are used first. Otherwise the result is the union of the
        ' members that have bounds, with the first such member seeding the box. A default
        ' Extents3d comes back when no member has bounds.
        If grp.Bounds.HasValue Then
            Return grp.Bounds.Value
        Else
            ext = New Extents3d()
            Dim found As Boolean = False
            For Each entId As ObjectId In grp.GetAllEntityIds()
                Dim ent As Entity = CType(entId.GetObject(OpenMode.ForRead), Entity)
                If ent.Bounds.HasValue Then
                    If found Then ext.AddExtents(ent.GeometricExtents) Else ext = ent.GeometricExtents
                    found = True
                End If
            Next
            Return ext
        End If
    End Function

    Public Function GroupId(objectId As ObjectId) As ObjectId
        Dim ids As ObjectIdCollection = GroupIdsFromEntity(objectId)
        ' Only the first group is returned, and ObjectId.Null comes back when the entity belongs
        ' to none.
        Return If(ids.Count > 0, ids(0), ObjectId.Null)
    End Function

    Public Function GroupIdsFromEntity(objectId As ObjectId) As ObjectIdCollection
        Dim result As New ObjectIdCollection()
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim reactorIds As ObjectIdCollection
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' A group sits on each member's persistent reactor list, so scanning those reactors
            ' yields the groups that contain the entity.
            reactorIds = tr.GetObject(objectId, OpenMode.ForRead).GetPersistentReactorIds()
            For Each reactorId As Object In reactorIds
                Dim obj As DBObject = tr.GetObject(CType(reactorId, ObjectId), OpenMode.ForRead)
                ' The exact type test admits Group only, skipping subclasses and other reactor
                ' objects such as dictionaries.
                If obj.GetType() Is GetType(Autodesk.AutoCAD.DatabaseServices.Group) Then result.Add(obj.ObjectId)
            Next
            tr.Commit()
        End Using
        Return result
    End Function

    Public Function Group(iss As List(Of ObjectId), Optional discribe As String = "NEO") As ObjectId
        Return Group(iss.ToCollection(), discribe)
    End Function

    Public Function Group(iss As ObjectIdCollection, Optional discribe As String = "NEO") As ObjectId
        Dim groupObjId As ObjectId = ObjectId.Null
        If iss.Count > 0 Then
            ' The name is "NEO_" plus eight random characters; the discribe argument only becomes
            ' the group's description.
            Dim groupName As String = "NEO_" & Utils.RandomString(8)
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                Dim groupDict As DBDictionary = TryCast(tr.GetObject(HostApplicationServices.WorkingDatabase.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                Do
                    Try
                        SymbolUtilityServices.ValidateSymbolName(groupName, False)
                        If groupDict.Contains(groupName) Then groupName = "NEO_" & Utils.RandomString(8)
                    Catch ex As Exception
                        groupName = "NEO_" & Utils.RandomString(8)
                    End Try
                Loop While Equals(groupName, "")
                Dim grp As New Autodesk.AutoCAD.DatabaseServices.Group(discribe, True)
                groupDict.UpgradeOpen()
                ' The group is put in the dictionary and registered with the transaction before
                ' its entities are inserted. An empty input leaves the result as ObjectId.Null.
                groupObjId = groupDict.SetAt(groupName, grp)
                tr.AddNewlyCreatedDBObject(grp, True)
                grp.InsertAt(0, iss)
                tr.Commit()
            End Using
        End If
        Return groupObjId
    End Function
End Module

End Namespace
