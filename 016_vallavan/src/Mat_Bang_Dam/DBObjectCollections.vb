' Extension helpers for AutoCAD object collections: they convert between DBObjectCollection,
' arrays and typed lists, filter by type and predicate, append new entities to a block table
' record, and join curves into one. The IEnumerable overloads pass through ToCollection, so
' filtering and database writes share the DBObjectCollection code. The ToDatabase overloads that
' take no transaction lock the document from Curs.Document, open the working database's current
' space for write in their own transaction, hand off to the transaction overload and commit.
' Entities that already have an ObjectId are skipped rather than appended again.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Mat_Bang_Dam
Module DBObjectCollections
    <Runtime.CompilerServices.Extension()>
    Public Function GetExtents(ByVal dbs As DBObjectCollection) As Extents3d
        ' Nothing is computed here; the bounds come entirely from
        ' Tao_Thep.DBObjectCollectionExtensions.GetExtents.
        Return Tao_Thep.DBObjectCollectionExtensions.GetExtents(dbs)
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToList(Of T As DBObject)(ByVal dbs As DBObjectCollection, Optional ByVal predicate As Func(Of T, Boolean) = Nothing) As List(Of T)
        Dim result As List(Of T) = New List(Of T)
        Dim obj As Object
        Dim _tmpEngVar As T
        ' TryCast silently drops items that are not of type T, and source order is kept, so a
        ' collection of Line, Circle, Line with T = Line yields the two lines in order.
        For Each obj In dbs
            _tmpEngVar = TryCast(obj, T)
            If _tmpEngVar IsNot Nothing Then
                result.Add(_tmpEngVar)
            End If
        Next

        ' The predicate runs only after the type filter, so it never receives Nothing or an object
        ' of another type.
        If predicate Is Nothing Then
            Return result
        End If

        Return result.Where(predicate).ToList()
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(dbs As DBObjectCollection, dbs0 As DBObjectCollection)
        ' Each object of dbs0 is appended to dbs in enumeration order.
        For Each db0 As DBObject In dbs0
            dbs.Add(db0)
        Next
    End Sub
    ''' <summary>
    ''' Appends the curves of dbs0 to lst (other objects are skipped).
    ''' </summary>
    Public Sub Add(lst As List(Of Curve), dbs0 As DBObjectCollection)
        ' This overload has no Extension attribute, so it is called as
        ' DBObjectCollections.Add(lst, dbs0) and not as lst.Add(dbs0).
        lst.AddRange(dbs0.OfType(Of Curve))
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub Add(dbs As DBObjectCollection, ParamArray dbs0 As DBObject())
        For Each db0 As DBObject In dbs0
            dbs.Add(db0)
        Next
    End Sub
    <Runtime.CompilerServices.Extension()>
    Public Function ToList(Of T As DBObject)(ByVal dbs As IEnumerable(Of DBObject), Optional ByVal predicate As Func(Of T, Boolean) = Nothing) As List(Of T)
        ' Rebuilding a DBObjectCollection lets the collection overload do the type and predicate
        ' filtering, so both overloads behave the same.
        Return ToList(Of T)(ToCollection(dbs), predicate)
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToCollection(Of T As DBObject)(ByVal dbs As IEnumerable(Of T)) As DBObjectCollection
        ' Count on an IEnumerable is the LINQ extension and may enumerate the source; empty input
        ' gives a new empty collection.
        If dbs.Count <= 0 Then Return New DBObjectCollection
        Dim result As New DBObjectCollection
        ' The module-qualified call selects the ParamArray Add overload, which appends every array
        ' element.
        DBObjectCollections.Add(result, dbs.ToArray())
        Return result
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToDatabase(Of T As DBObject)(ByVal dbs As List(Of T), tr As Transaction, btr As BlockTableRecord, Optional color As Integer = -1) As ObjectIdCollection
        ' Forwards through ToCollection, so the rules of the DBObjectCollection overload apply.
        Return ToDatabase(dbs.ToCollection, tr, btr, color)
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToDatabase(Of T As DBObject)(ByVal dbs As IEnumerable(Of T), tr As Transaction, btr As BlockTableRecord, Optional color As Integer = -1) As ObjectIdCollection
        Return ToDatabase(dbs.ToCollection, tr, btr, color)
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToDatabase(ByVal dbs As DBObjectCollection, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = -1) As ObjectIdCollection
        Dim result As ObjectIdCollection = New ObjectIdCollection
        If dbs.Count = 0 Then
            Return result
        End If

        For Each obj As DBObject In dbs
            Dim db As Entity = TryCast(obj, Entity)
            ' Non-entities and entities already in a database are skipped, so a second call
            ' appends nothing again and the result can hold fewer ids than dbs.Count.
            If db Is Nothing OrElse db.ObjectId <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null Then Continue For
            ' Only 0 to 256 are applied as ACI colors (0 ByBlock, 256 ByLayer); the default -1
            ' leaves each entity's color unchanged.
            If color >= 0 AndAlso color <= 256 Then
                db.ColorIndex = color
            End If
            ' AppendEntity must come before AddNewlyCreatedDBObject so the transaction can take
            ' the newly added object.
            result.Add(btr.AppendEntity(db))
            tr.AddNewlyCreatedDBObject(db, True)
        Next
        Return result
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToDatabase(ByVal dbs As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection, Optional color As Integer = -1) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim doc = Curs.Document
        Dim result As ObjectIdCollection = New ObjectIdCollection
        If dbs.Count = 0 Then
            Return result
        End If
        Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' CurrentSpaceId is model space or the active paper space, whichever is current.
                Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                result = dbs.ToDatabase(tr, btr, color)
                ' Without Commit, disposing the transaction aborts it and the appended entities
                ' are discarded.
                tr.Commit()
            End Using
        End Using

        Return result
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToDatabase(Of T As DBObject)(ByVal dbs As IEnumerable(Of T), Optional color As Integer = -1) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim doc = Curs.Document
        Dim result As ObjectIdCollection = New ObjectIdCollection
        If dbs.Count = 0 Then
            Return result
        End If
        Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Using doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ' This resolves to the IEnumerable overload that takes a transaction, which goes
                ' through ToCollection.
                result = dbs.ToDatabase(tr, btr, color)
                tr.Commit()
            End Using
        End Using

        Return result
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function TryCombineStraight(Of T As Curve)(ByVal ents As List(Of T)) As Curve
        ' ents must hold at least one curve; an empty list makes ents(0) throw.
        Dim line As Curve = TryCast(ents(0), Curve)
        Dim base = Curves.FromVertexs(line.StartPoint, line.EndPoint)
        ' The color index is copied only for an ACI color; ByLayer, ByBlock or true colors keep
        ' the new curve's default color.
        If line.Color.IsByAci Then
            base.ColorIndex = line.ColorIndex
        End If

        base.LineWeight = line.LineWeight
        base.LinetypeScale = line.LinetypeScale
        ' Only the first curve's end points go into base; the remaining curves are joined onto it,
        ' and the result is a new entity outside any database.
        base.JoinEntities(ents.Skip(1).ToArray)
        Return base
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToArray(ByVal dbs As DBObjectCollection) As DBObject()
        Dim result As List(Of DBObject) = New List(Of DBObject)
        For Each db As DBObject In dbs
            result.Add(db)
        Next

        Return result.ToArray()
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function ToList(ByVal dbs As DBObjectCollection) As List(Of Autodesk.AutoCAD.DatabaseServices.DBObject)
        Dim result As List(Of Autodesk.AutoCAD.DatabaseServices.DBObject) = New List(Of Autodesk.AutoCAD.DatabaseServices.DBObject)
        For Each db As Autodesk.AutoCAD.DatabaseServices.DBObject In dbs
            result.Add(db)
        Next

        Return result
    End Function
    ''' <summary>Opens each id with tr in mode om and keeps the objects of type T that pass predicate (all when Nothing).</summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ToList(Of T As DBObject)(ByVal ids As IEnumerable(Of ObjectId), tr As Transaction, om As OpenMode, Optional ByVal predicate As Func(Of T, Boolean) = Nothing) As List(Of T)
        Dim result As New List(Of T)
        For Each id As ObjectId In ids
            ' Ids whose objects are not of type T are dropped; the objects stay tied to tr and
            ' must be used before tr ends.
            Dim obj As T = TryCast(tr.GetObject(id, om), T)
            If obj IsNot Nothing AndAlso (predicate Is Nothing OrElse predicate(obj)) Then result.Add(obj)
        Next
        Return result
    End Function
    ''' <summary>Copies of the objects (not in any database), in the same order.</summary>
    <Runtime.CompilerServices.Extension()>
    Public Function Clone(Of T As DBObject)(ByVal dbs As List(Of T)) As List(Of T)
        ' Each element is cloned and cast back to T, so the order and the count match the input.
        Return dbs.Select(Function(x) CType(x.Clone(), T)).ToList()
    End Function
End Module
End Namespace
