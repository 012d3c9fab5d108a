' Extension helpers that add entities to a block table record inside a transaction, find model
' space, list layout names in tab order, and open a drawing. A drawing is opened either by reusing
' an already open document or by reading it from disk into a new database.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Module DatabaseExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Function ToDatabase(db As Entity, tr As Transaction, btr As BlockTableRecord) As ObjectId
        ' An entity that already has an ObjectId is returned as is and not appended again, so a
        ' second call gives back the same id.
        If db.ObjectId <> ObjectId.Null Then
            Return db.ObjectId
        End If
        ' AddNewlyCreatedDBObject must follow AppendEntity so the transaction takes over the new
        ' entity. Committing that transaction is left to the caller.
        btr.AppendEntity(db)
        tr.AddNewlyCreatedDBObject(db, True)
        Return db.ObjectId
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToDatabase(dbs As DBObjectCollection) As ObjectIdCollection
        Dim acObjIdColl As New ObjectIdCollection
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acBlkTblRec As BlockTableRecord
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            acBlkTblRec = acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite)
            For Each db As Entity In dbs
                acObjIdColl.Add(ToDatabase(db, acTrans, acBlkTblRec))
            Next
            acTrans.Commit()
        End Using
        Return acObjIdColl
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function ToDatabase(dbs As DBObjectCollection, tr As Transaction, btr As BlockTableRecord) As ObjectIdCollection
        Dim acObjIdColl As New ObjectIdCollection
        For Each db As Entity In dbs
            acObjIdColl.Add(ToDatabase(db, tr, btr))
        Next
        Return acObjIdColl
    End Function
    <System.Runtime.CompilerServices.Extension>
    Function ModelSpaceId(ByVal Db As Database) As ObjectId
        Return SymbolUtilityServices.GetBlockModelSpaceId(Db)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetLayoutName(db As Database) As List(Of String)
        Dim dic As New Dictionary(Of String, Integer)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim layoutdic As DBDictionary = tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead, False)
            For Each kv As DBDictionaryEntry In layoutdic
                Dim layid As ObjectId = kv.Value
                Dim layout As Layout = tr.GetObject(layid, OpenMode.ForRead)
                dic.Add(layout.LayoutName, layout.TabOrder)
            Next
            tr.Commit()
        End Using

        Return (From x In dic Order By x.Value Select x.Key).ToList()
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function OpenDwgFile(dc As Autodesk.AutoCAD.ApplicationServices.DocumentCollection, filename As String, ByRef wasOpened As Boolean) As Database
        For Each doc As Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            If doc.Name = filename Then
                wasOpened = True
                Return doc.Database
            End If
        Next
        ' The database is created empty and without a document. If reading fails, it is disposed
        ' before the exception is rethrown.
        Dim db As New Database(False, True)
        Try
            db.ReadDwgFile(filename,
                           FileOpenMode.OpenForReadAndAllShare,
                           True,
                           Nothing)
        Catch
            db.Dispose()
            Throw
        End Try
        wasOpened = False
        Return db
    End Function
End Module
