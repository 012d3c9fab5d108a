' Helpers for adding entities to a drawing database and for reaching layouts and drawing files.
' ToDatabase comes in two forms: one that takes a transaction and block table record, and one that
' fills in whichever of them is missing from the working database's current space, starting and
' committing its own transaction only when neither is given. GetLayoutName reads the layout
' records in its own transaction and returns their names in tab order. OpenDwgFile and OpenFile
' first look for the file among the documents already open and report through wasOpened whether it
' was, so a caller can tell an open document from a newly read or opened one.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module DatabaseExtentstions

    <System.Runtime.CompilerServices.Extension>
    Public Function ToDatabase(ByVal db As Entity, tr As Transaction, btr As BlockTableRecord) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        btr.AppendEntity(db)
        tr.AddNewlyCreatedDBObject(db, True)
        Return db.ObjectId
    End Function
    ''' <summary>
    ''' Thêm đối tượng vào bản vẽ
    ''' </summary>
    ''' <param name="d"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToDatabase(
        ByVal d As DBObject,
        Optional tr As Transaction = Nothing,
        Optional btr As BlockTableRecord = Nothing,
        Optional color As Integer = -1
        ) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' An object already in a database returns its existing id without being recolored or
        ' appended again.
        If d Is Nothing Then Return ObjectId.Null
        If d.ObjectId <> ObjectId.Null Then
            Return d.ObjectId
        End If

        Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim re As ObjectId = ObjectId.Null
        ' Three cases: neither tr nor btr given, so the method runs its own transaction; only tr
        ' given, so the current space is opened with tr; or both given and used directly.
        If tr Is Nothing AndAlso btr Is Nothing Then
            Using tr2 As Transaction = db.TransactionManager.StartTransaction()
                Dim btr2 = TryCast(tr2.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim ent2 = TryCast(d, Entity)
                ' Colors 0 to 256 are applied as ACI, the same range as the collection overload;
                ' the default -1 leaves the color as it is.
                If color >= 0 AndAlso color < 257 Then
                    ent2.ColorIndex = color
                End If
                re = btr2.AppendEntity(ent2)
                tr2.AddNewlyCreatedDBObject(ent2, True)
                ' Only this branch commits; in the other branches the caller's transaction decides
                ' whether the entity is kept.
                tr2.Commit()
            End Using
        ElseIf btr Is Nothing Then
            ' The current space is opened through the caller's transaction, so it stays open for
            ' write until that transaction ends.
            btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim ent = TryCast(d, Entity)
            If color >= 0 AndAlso color < 257 Then
                ent.ColorIndex = color
            End If
            re = btr.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
        Else
            Dim ent = TryCast(d, Entity)
            If color >= 0 AndAlso color < 257 Then
                ent.ColorIndex = color
            End If
            re = btr.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
        End If
        Return re

    End Function
    ''' <summary>
    ''' ID modelspace
    ''' </summary>
    ''' <param name="Db"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function ModelSpaceId(Db As Autodesk.AutoCAD.DatabaseServices.Database) As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' Always model space, whatever space is current, unlike ToDatabase, which uses
        ' CurrentSpaceId.
        Return SymbolUtilityServices.GetBlockModelSpaceId(Db)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function GetLayoutName(ByVal db As Autodesk.AutoCAD.DatabaseServices.Database) As List(Of String)
        Dim dtemp As New Dictionary(Of String, Integer)
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim LayDict As DBDictionary = TryCast(tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead, False), DBDictionary)
            For Each entry As DBDictionaryEntry In LayDict
                Dim layoutId = entry.Value
                Dim lay = TryCast(tr.GetObject(layoutId, OpenMode.ForRead), Layout)
                dtemp.Add(lay.LayoutName, lay.TabOrder)
            Next
            tr.Commit()
        End Using
        ' Names are sorted by TabOrder; for example Model (0), Layout2 (2), Layout1 (1) gives
        ' Model, Layout1, Layout2.
        Return dtemp.OrderBy(Function(x) x.Value).Select(Function(x) x.Key).ToList()
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function OpenDwgFile(dc As Autodesk.AutoCAD.ApplicationServices.DocumentCollection, filename As String, ByRef wasOpened As Boolean) As Autodesk.AutoCAD.DatabaseServices.Database
        ' Get existing DocumentCollection object
        For Each doc As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            ' Plain string equality against doc.Name, so the same file written as a different path
            ' string is not matched.
            If doc.Name = filename Then
                wasOpened = True
                Return doc.Database
            End If
        Next

        'Not already open, get the DWG
        Dim tempDb As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
        ' Database(False, True) builds an empty database with no document; the Catch disposes it
        ' before rethrowing, so a failed read does not leave it undisposed.
        Try
            tempDb.ReadDwgFile(filename, FileOpenMode.OpenForReadAndAllShare, True, Nothing)
        Catch
            tempDb.Dispose()
            Throw
        End Try

        ' Pass as output paramenter "WasOpen"
        wasOpened = False
        ' Here the caller receives a side database read from disk rather than one that belongs to
        ' an open document.
        Return tempDb

    End Function
    ''' <summary>
    ''' Mở file
    ''' </summary>
    ''' <param name="dc"></param>
    ''' <param name="filename"></param>
    ''' <param name="wasOpened"></param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function OpenFile(dc As Autodesk.AutoCAD.ApplicationServices.DocumentCollection, filename As String, ByRef wasOpened As Boolean) As Autodesk.AutoCAD.ApplicationServices.Document
        ' Get existing DocumentCollection object
        For Each doc As Autodesk.AutoCAD.ApplicationServices.Document In Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            If doc.Name = filename Then
                wasOpened = True
                Return doc
            End If
        Next

        ' Pass as output paramenter "WasOpen"
        wasOpened = False
        ' The second argument False opens the drawing for writing, not read-only.
        Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Open(filename, False)

    End Function

End Module
End Namespace
