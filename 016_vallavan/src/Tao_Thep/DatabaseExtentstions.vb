' Adds new entities to a block table record within the caller's transaction and gets the model
' space id. It also lists layout names in tab order and returns a Database for a drawing file,
' either from an already open document or by reading the file as a side database. For the
' ToDatabase calls the caller supplies and commits the transaction, while GetLayoutName opens and
' commits its own.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Tao_Thep
Module DatabaseExtentstions

    <Extension()>
    Public Function ToDatabase(db As Entity, tr As Transaction, btr As BlockTableRecord) As ObjectId
        ' btr must be open for write; the entity is registered with the transaction after it is
        ' appended, so committing or aborting also covers it.
        btr.AppendEntity(db)
        tr.AddNewlyCreatedDBObject(db, True)
        Return db.ObjectId
    End Function

    <Extension()>
    Public Function ToDatabase(dbs As DBObjectCollection, tr As Transaction, btr As BlockTableRecord) As ObjectIdCollection
        Dim result As New ObjectIdCollection
        ' Each item is cast to Entity, and the ids come back in collection order.
        For Each db As Entity In dbs
            result.Add(db.ToDatabase(tr, btr))
        Next
        Return result
    End Function

    <Extension()>
    Public Function ModelSpaceId(Db As Database) As ObjectId
        Return SymbolUtilityServices.GetBlockModelSpaceId(Db)
    End Function

    <Extension()>
    Public Function GetLayoutName(db As Database) As List(Of String)
        Dim mydir = New Dictionary(Of String, Integer)
        Using Tr = db.TransactionManager.StartTransaction
            Dim Menu As DBDictionary = TryCast(Tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead, False), DBDictionary)
            For Each Item As DBDictionaryEntry In Menu
                Dim oid = Item.Value
                Dim down = Tr.GetObject(oid, OpenMode.ForRead)
                Dim lo As Layout = TryCast(down, Layout)
                ' Dictionary.Add throws if two layouts share a name; the map is sorted by tab
                ' order when it is returned.
                mydir.Add(lo.LayoutName, lo.TabOrder)
            Next
            Tr.Commit()
        End Using
        Return mydir.OrderBy(Function(x) x.Value).Select(Function(x) x.Key).ToList
    End Function

    <Extension()>
    Public Function OpenDwgFile(dc As DocumentCollection, filename As String, ByRef wasOpened As Boolean) As Database
        ' An open drawing whose Name equals filename is reused; its database belongs to that
        ' document, so wasOpened = True tells the caller not to dispose it.
        For Each doc As Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            If doc.Name = (filename) Then
                wasOpened = True
                Return doc.Database
            End If
        Next
        ' Creates a side database with no default objects and no document; on a read failure it is
        ' disposed before the exception is rethrown, and on success the caller owns it.
        Dim db As New Database(False, True)
        Try
            db.ReadDwgFile(filename, FileOpenMode.OpenForReadAndAllShare, True, Nothing)
        Catch
            db.Dispose()
            Throw
        End Try
        wasOpened = False
        Return db
    End Function
End Module
End Namespace
