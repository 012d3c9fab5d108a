' Provides helpers for the symbol tables of an AutoCAD drawing database. They look up records by
' name, create layers, text styles and registered application names, lock and unlock layers, save
' block preview bitmaps, and copy blocks, layers and dimension styles in from other DWG files.
' Most methods work on HostApplicationServices.WorkingDatabase and start and commit their own
' transaction, so a caller does not need one open. Methods that read another drawing share one
' sequence: create an empty side Database(False, True), fill it with TryReadFile, read it or clone
' from it with WblockCloneObjects, then call CloseInput and Dispose and delete any temporary copy.
' Objects these methods build, such as BlockReference, AttributeReference and exploded pieces, are
' returned without being added to the database.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Tao_Thep
Module Tbls
    ''' <summary>
    ''' Chooses which symbol table Search reads; Search compares against these members only, not
    ''' their numeric values.
    ''' </summary>
    Public Enum TBType
        Block = 0
        TextStyle = 1
        DimStyle = 2
        Layer = 3
        LineType = 4
    End Enum

    Public Sub SetTextStyle(ByVal e As Entity, Optional ByVal def As String = "Standard")
        ' An entity that is not yet in a database has a Nothing Database, so the style is then
        ' looked up in the working database.
        Dim db As Database = e.Database
        If db Is Nothing Then db = HostApplicationServices.WorkingDatabase

        ' Search returns ObjectId.Null for a missing text style, so an unknown name leaves the
        ' entity's style unchanged.
        Dim sId As ObjectId = Search(db, def, TBType.TextStyle)
        ' Only DBText gets the style; any other entity type passes through unchanged, even when
        ' the style exists.
        Dim t As DBText = TryCast(e, DBText)
        If t IsNot Nothing Then
            If sId <> ObjectId.Null Then t.TextStyleId = sId
        End If
    End Sub

    Public Function InsertDWGAsBlock(ByVal fileName As String, ByVal blockName As String) As ObjectId
        ' The block is always defined in the active document's database, whatever database is
        ' current for other methods.
        Dim acDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim ed As Editor = acDoc.Editor
        Dim IdorName As String = blockName
        Dim objId As ObjectId = ObjectId.Null
        ' The document lock lets this write to the active drawing when the call does not come from
        ' a command running in document context.
        Using acDoc.LockDocument()
            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' An existing definition wins, so fileName is not read at all and a changed file
                ' does not update the block.
                If bt.Has(blockName) Then
                    objId = bt(blockName)
                Else
                    ' False builds no default objects and True marks the database as having no
                    ' document, so ReadDwgFile can fill it from an empty start.
                    Using acCurDbTmp As Database = New Database(False, True)
                        Try
                            acCurDbTmp.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, True, "")
                            ' Insert turns the side database's whole model space into a new block
                            ' definition named blockName and returns that record's id.
                            objId = acCurDb.Insert(IdorName, acCurDbTmp, False)
                            ed.WriteMessage(vbLf & "SUCCESS: " + blockName)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            acadApp.ShowAlertDialog(ex.Message)
                        End Try
                    End Using
                End If
                tr.Commit()
            End Using
        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Lấy tên kiểu đường nét của Lớp.
    ''' </summary>
    Public Function LayerLineType(e As Autodesk.AutoCAD.DatabaseServices.Entity) As String
        ' Any exception, such as a Nothing layer or linetype record, is swallowed, and the
        ' "Continuous" default is returned.
        Dim s As String = "Continuous"
        Try
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim la As LayerTableRecord = TryCast(tr.GetObject(e.LayerId, OpenMode.ForRead), LayerTableRecord)
                ' The name returned is the one the layer's own linetype record holds; it is never
                ' ByLayer.
                Dim ltId As ObjectId = la.LinetypeObjectId
                Dim lt As LinetypeTableRecord = TryCast(tr.GetObject(ltId, OpenMode.ForRead), LinetypeTableRecord)
                s = lt.Name
                tr.Commit()
            End Using
        Catch
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Lấy chỉ số màu của Lớp.
    ''' </summary>
    Public Function LayerColorIndex(e As Autodesk.AutoCAD.DatabaseServices.Entity) As Integer
        ' Falls back to color index 7 when the layer cannot be read.
        Dim s As Integer = 7
        Try
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim la As LayerTableRecord = TryCast(tr.GetObject(e.LayerId, OpenMode.ForRead), LayerTableRecord)
                s = la.Color.ColorIndex
                tr.Commit()
            End Using
        Catch
        End Try
        Return s
    End Function
    ''' <summary>
    ''' Đặt lại lớp cho đối tượng, nếu Lớp chưa tồn tại thì sẽ tạo lớp mới.
    ''' </summary>
    Public Sub SetLayer(ByVal id As ObjectId, ByVal kpath As String, ByVal kname As String, Optional ByVal createnew As Boolean = True)
        ' The layer name comes from Regs.Get with kpath and kname, and "0" is passed as its third
        ' argument.
        Dim la As String = Regs.Get(kpath, kname, "0")
        Using tr As Transaction = id.Database.TransactionManager.StartTransaction
            If createnew Then
                ' AddLayer starts its own transaction on the same database before the entity is
                ' opened; on an invalid name it returns Null instead of throwing.
                AddLayer(id.Database, la, True)
            End If
            Try
                ' forceOpenOnLockedLayer is True, so entities on locked layers still get the new
                ' layer; erased entities are not opened.
                Dim e As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite, False, True), Entity)
                ' Assigning by name needs the layer to exist, so when createnew is False or
                ' AddLayer failed this may throw; the exception is swallowed and the entity keeps
                ' its layer.
                e.Layer = la
            Catch
            End Try
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Đặt lại lớp cho đối tượng, nếu Lớp chưa tồn tại thì sẽ tạo lớp mới.
    ''' </summary>
    Public Sub SetLayer(ByVal ent As Entity, ByVal kpath As String, ByVal kname As String, ByVal def As String, Optional ByVal createnew As Boolean = True)
        ' The entity object is changed in memory only; the caller must have it open for write and
        ' must commit its own transaction.
        Dim la As String = Regs.Get(kpath, kname, def)
        If createnew Then
            ' With createnew this hands off to the overload that creates the layer in the working
            ' database when it is missing.
            SetLayer(ent, la)
        Else
            ' Without createnew only a layer already in the working database is assigned; a
            ' missing name leaves ent unchanged.
            Dim idLayer As ObjectId = Search(HostApplicationServices.WorkingDatabase, la, TBType.Layer)
            If ent IsNot Nothing AndAlso idLayer <> ObjectId.Null Then ent.LayerId = idLayer
        End If
    End Sub

    ''' <summary>
    ''' Đặt lại lớp cho đối tượng, nếu Lớp chưa tồn tại thì sẽ tạo lớp mới.
    ''' </summary>
    Public Sub SetLayer(ent As Entity, ByVal la As String)
        ' AddLayer returns the existing id, or creates the layer as plottable with color index 0
        ' and CONTINUOUS linetype.
        Dim idLayer As ObjectId = AddLayer(HostApplicationServices.WorkingDatabase, la)

        Try
            If ent IsNot Nothing AndAlso idLayer <> ObjectId.Null Then ent.LayerId = idLayer
        Catch ex As Exception
            EDs.Princ("SetLayer Error: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lấy danh sách lớp đang bị khóa
    ''' </summary>
    Public Function LockedLayers() As ObjectIdCollection
        ' Returns a snapshot in layer table order, or an empty collection when nothing is locked.
        ' It is the same kind of input UnLockLayers and LockLayers take, so a caller can unlock
        ' exactly these layers around an edit and then relock the same set.
        Dim ids As ObjectIdCollection = New ObjectIdCollection
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim lt As LayerTable = TryCast(tr.GetObject(HostApplicationServices.WorkingDatabase.LayerTableId, OpenMode.ForRead), LayerTable)
            For Each id As ObjectId In lt
                Dim la As LayerTableRecord = TryCast(tr.GetObject(id, OpenMode.ForRead), LayerTableRecord)
                If la.IsLocked Then ids.Add(id)
            Next
            tr.Commit()
        End Using
        Return ids
    End Function

    Public Sub UnLockLayers(ByVal lockedlayers As ObjectIdCollection)
        ' An empty set returns before any transaction starts.
        If lockedlayers.Count = 0 Then Return
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            For Each id As ObjectId In lockedlayers
                Try
                    ' Erased records are opened too. A failure on one id is skipped so the rest of
                    ' the set is still unlocked.
                    Dim la As LayerTableRecord = TryCast(tr.GetObject(id, OpenMode.ForWrite, True, True), LayerTableRecord)
                    la.IsLocked = False
                Catch
                End Try
            Next
            tr.Commit()
        End Using
    End Sub

    Public Sub LockLayers(ByVal lockedlayers As ObjectIdCollection)
        If lockedlayers.Count = 0 Then Return
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            For Each id As ObjectId In lockedlayers
                ' There is no per-id catch here, so one failing id ends the loop with an
                ' exception; the uncommitted transaction is then rolled back and no layer in the
                ' set is locked.
                Dim la As LayerTableRecord = TryCast(tr.GetObject(id, OpenMode.ForWrite), LayerTableRecord)
                la.IsLocked = True
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Reads dwgpath straight into db first. If that throws, for example because another process
    ''' holds the file, it copies the file to a unique temp path and reads the copy. Returns the
    ''' temp path only when a copy was made, so callers can delete it after CloseInput. Exceptions
    ''' from the copy or from the second read reach the caller.
    ''' </summary>
    Public Function TryReadFile(ByVal db As Database, ByVal dwgpath As String) As String
        Dim tempfile As String = ""
        Try
            ' The arguments allow code page conversion and give an empty password.
            db.ReadDwgFile(dwgpath, System.IO.FileShare.Read, True, "")
        Catch ex As Exception
            EDs.Princ("TryReadFile: " + ex.Message)
            tempfile = GetTempFileName()
            System.IO.File.Copy(dwgpath, tempfile, True)
            db.ReadDwgFile(tempfile, System.IO.FileShare.Read, True, "")
        End Try
        Return tempfile
    End Function

    ''' <summary>
    ''' Lấy tên đường dẫn tạm thời
    ''' </summary>
    Public Function GetTempFileName() As String
        ' A new GUID on each call keeps concurrent temp copies from colliding. The file has no
        ' extension.
        GetTempFileName = System.IO.Path.Combine(System.IO.Path.GetTempPath, Guid.NewGuid.ToString)
    End Function

    ''' <summary>
    ''' Lấy danh sách block trong file
    ''' </summary>
    Public Function GetAllBlock(ByVal filepath As String) As List(Of String)
        Dim s As New List(Of String)
        If System.IO.File.Exists(filepath) = False Then Return s

        Dim acCurDbTmp As Database = New Database(False, True)
        Dim tempfile As String = TryReadFile(acCurDbTmp, filepath)
        Dim bl As BlockTableRecord = Nothing
        Using tr As Transaction = acCurDbTmp.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(tr.GetObject(acCurDbTmp.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim idmap As New ObjectIdCollection
            For Each id As ObjectId In bt
                bl = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord)
                If (bl IsNot Nothing AndAlso
                    bl.IsLayout = False AndAlso bl.IsAnonymous = False) Then
                    s.Add(bl.Name)
                End If
            Next
            s.Sort()
            tr.Commit()
        End Using
        ' CloseInput(True) loads every object and releases the file, so the side database no
        ' longer holds the file when the temp copy is deleted.
        acCurDbTmp.CloseInput(True)
        acCurDbTmp.Dispose()
        If System.IO.File.Exists(tempfile) Then System.IO.File.Delete(tempfile)

        Return s
    End Function

    ''' <summary>
    ''' Lấy danh sách block trong file phù hợp với từ khóa kiểm tra
    ''' </summary>
    Public Function GetAllBlock(ByVal filepath As String, ByVal filter As String) As List(Of String)
        ' Compares whole names without regard to case: filter "door" returns DOOR, but "doo"
        ' returns nothing, unlike the substring match of the registry overload.
        Return GetAllBlock(filepath).Where(Function(x) x.ToUpper() = filter.ToUpper()).ToList()
    End Function

    ''' <summary>
    ''' Lấy danh sách block trong file phù hợp với từ khóa kiểm tra
    ''' </summary>
    Public Function GetAllBlock(ByVal keypath As String, ByVal kname As String, ByVal defaultpath As String, Optional ByVal filter As String = "") As List(Of String)
        Dim s As New List(Of String)
        ' The file path comes from Regs.Get with keypath and kname, and defaultpath is passed as
        ' its third argument.
        Dim filepath As String = Regs.Get(keypath, kname, defaultpath)
        If System.IO.File.Exists(filepath) = False Then Return s

        Dim acCurDbTmp As Database = New Database(False, True)
        Dim tempfile As String = TryReadFile(acCurDbTmp, filepath)

        Using tr As Transaction = acCurDbTmp.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(tr.GetObject(acCurDbTmp.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim idmap As New ObjectIdCollection
            For Each id As ObjectId In bt
                Dim bl As BlockTableRecord = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord)
                If bl.IsLayout = False AndAlso bl.IsAnonymous = False AndAlso
                        (filter = "" OrElse bl.Name.ToUpper.Contains(filter.ToUpper)) Then
                    s.Add(bl.Name)
                End If
            Next
            s.Sort()
            tr.Commit()
        End Using
        acCurDbTmp.CloseInput(True)
        acCurDbTmp.Dispose()
        If System.IO.File.Exists(tempfile) Then System.IO.File.Delete(tempfile)

        Return s
    End Function

    Public Function InitialBlockFromFile(ByVal blockName As String, ByVal filepath As String) As BlockReference
        ' Finds the definition in the working database or imports it from filepath, then returns
        ' an unattached reference at the origin with unit scale and no rotation; the caller must
        ' append it to a block table record.
        Dim blid As ObjectId = InitialBlockId(blockName, filepath)
        If blid = ObjectId.Null Then Return Nothing

        Return New BlockReference(Point3d.Origin, blid)
    End Function

    ''' <summary>
    ''' Tries each path in order and stops at the first that gives a reference. Example: three paths
    ''' with the block only in the second gives calls for indices 0 and 1. The first call already
    ''' succeeds, whatever its path, when the working database holds the block. atrs ends up with
    ''' the list from the last attempt, and an empty path list returns Nothing.
    ''' </summary>
    Public Function InitialBlockFromFiles(ByVal blockName As String, ByVal p As Point3d,
                ByRef atrs As List(Of AttributeReference), ByVal filepaths As List(Of String),
                ByVal angle As Double, ByVal scale As Double) As BlockReference
        If filepaths.Count = 0 Then Return Nothing
        Dim i As Integer = 0
        Dim bl As BlockReference = InitialBlockFromFile(blockName, atrs, filepaths(i), p, angle, scale)
        While bl Is Nothing AndAlso i < filepaths.Count - 1
            i += 1
            bl = InitialBlockFromFile(blockName, atrs, filepaths(i), p, angle, scale)
        End While
        Return bl
    End Function

    Public Function InitialBlockFromFile(ByVal blockName As String, ByVal filepath As String,
                        ByVal p As Point3d, Optional ByVal angle As Double = 0, Optional ByVal scale As Double = 1) As BlockReference
        Dim atrs As List(Of AttributeReference) = New List(Of AttributeReference)
        ' atrs is a throwaway list here, so callers of this overload get no attribute references.
        Return InitialBlockFromFile(blockName, atrs, filepath, p, angle, scale)
    End Function

    ''' <summary>
    ''' Lấy đối tượng BlockReference, nếu block đó chưa tồn tại thì tạo mới.
    ''' </summary>
    Public Function InitialBlockFromFile(ByVal blockName As String, ByRef atrs As List(Of AttributeReference),
                ByVal filepath As String, ByVal p As Point3d, Optional ByVal angle As Double = 0,
                Optional ByVal scale As Double = 1) As BlockReference
        ' ByRef replacement means the caller's variable always gets a fresh list, empty when no
        ' block is found.
        atrs = New List(Of AttributeReference)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim bref As BlockReference = Nothing
        Using tr As Transaction = db.TransactionManager.StartTransaction
            ' ObjectId.GetObject uses the top transaction, which is tr.
            Dim bt As BlockTable = TryCast(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            'Initial block if not existed
            Dim idBlock As ObjectId = ObjectId.Null
            ' A definition that exists but is erased counts as missing, so the block is brought in
            ' again from the file.
            If bt.Has(blockName) AndAlso bt(blockName).IsErased = False Then
                idBlock = bt(blockName)
            Else
                ' A missing file returns Nothing; tr is disposed without a commit, and nothing has
                ' changed by then.
                If Not System.IO.File.Exists(filepath) Then Return bref

                Dim acCurDbTmp As Database = New Database(False, True)
                Dim tempfile As String = TryReadFile(acCurDbTmp, filepath)
                Using tr1 As Transaction = acCurDbTmp.TransactionManager.StartTransaction
                    Dim bt1 As BlockTable = TryCast(tr1.GetObject(acCurDbTmp.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim idmap As ObjectIdCollection = New ObjectIdCollection
                    If bt1.Has(blockName) Then
                        idBlock = bt1(blockName)
                        idmap.Add(idBlock)
                        Dim iMap As New IdMapping
                        ' Replace overwrites a same-named record in the working database. Layers,
                        ' styles and nested blocks the definition refers to are copied with it.
                        acCurDbTmp.WblockCloneObjects(idmap, db.BlockTableId, iMap, DuplicateRecordCloning.Replace, False)
                        ' Maps the side database id to the new id in db. Without this, idBlock
                        ' would point into the side database, which is disposed a few lines below.
                        idBlock = iMap(idBlock).Value
                    End If
                End Using
                acCurDbTmp.CloseInput(True)
                acCurDbTmp.Dispose()
                If System.IO.File.Exists(tempfile) Then System.IO.File.Delete(tempfile)
            End If

            If idBlock <> ObjectId.Null Then
                bref = New BlockReference(p, idBlock)
                ' A single scale is applied to all three axes, so 2 gives Scale3d(2, 2, 2); angle
                ' is in radians.
                bref.ScaleFactors = New Scale3d(scale)
                bref.Rotation = angle

                Dim btr As BlockTableRecord = TryCast(idBlock.GetObject(OpenMode.ForRead), BlockTableRecord)
                If btr IsNot Nothing Then
                    ' Each non-constant attribute definition gets a reference placed through
                    ' bref.BlockTransform, so it follows the insertion point, rotation and scale.
                    ' Constant attributes are drawn from the definition and need none. The caller
                    ' appends these to bref.AttributeCollection after adding bref to a block table
                    ' record.
                    For Each id As ObjectId In btr
                        Dim dbo As DBObject = id.GetObject(OpenMode.ForRead)
                        Dim atd As AttributeDefinition = TryCast(dbo, AttributeDefinition)
                        If atd IsNot Nothing Then
                            If Not atd.Constant Then
                                Dim atr As AttributeReference = New AttributeReference
                                atr.SetAttributeFromBlock(atd, bref.BlockTransform)
                                atrs.Add(atr)
                            End If
                        End If
                    Next
                End If
            End If
            ' The commit keeps any cloned definition even though bref itself never enters the
            ' database.
            tr.Commit()
        End Using
        Return bref
    End Function

    ''' <summary>
    ''' Kiểm tra thông tin tất cả các đối tượng trong file DWG, nếu đối tượng nào chưa tồn tại, thì được import vào Database mặc định
    ''' </summary>
    Public Sub InitialDWG(ByVal dwgpath As String,
                          Optional ByVal dimstyle As Boolean = True, Optional ByVal layer As Boolean = True,
                          Optional ByVal block As Boolean = True)
        ' Copies into the working database every layer, dimension style and named non-layout block
        ' from dwgpath whose name it lacks; each flag turns one category off. Existing records are
        ' left as they are.
        Dim path As String = dwgpath

        If System.IO.File.Exists(path) = False Then Return

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim acCurDbTmp As Database = New Database(False, True)
            ' Reads the file directly rather than through TryReadFile, so a file that cannot be
            ' read throws out of this method before any section runs.
            acCurDbTmp.ReadDwgFile(dwgpath, System.IO.FileShare.Read, True, "")
            Using tr1 As Transaction = acCurDbTmp.TransactionManager.StartTransaction
                If layer Then
                    ' Each section has its own Try, so a failure in layers does not stop dimension
                    ' styles or blocks; the message box reports it.
                    Try
                        Dim bt As LayerTable = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                        Dim idmap As ObjectIdCollection = New ObjectIdCollection

                        'chek and add Layer
                        Dim bt1 As LayerTable = TryCast(tr1.GetObject(acCurDbTmp.LayerTableId, OpenMode.ForRead), LayerTable)
                        For Each id As ObjectId In bt1
                            Dim obj As LayerTableRecord = TryCast(tr1.GetObject(id, OpenMode.ForRead, False), LayerTableRecord)
                            ' Only missing names are queued, so Replace never overwrites an
                            ' existing layer here; it only governs what comes along with the
                            ' clone.
                            If Not bt.Has(obj.Name) Then
                                idmap.Add(id)
                                EDs.Princ("Layer is copied: " + obj.Name)
                            Else
                                EDs.Princ("Layer is exists: " + obj.Name)
                            End If
                            obj.Dispose()
                        Next

                        Dim iMap As IdMapping = New IdMapping
                        ' Cloning into the layer table also brings in the linetypes those layers
                        ' refer to.
                        acCurDbTmp.WblockCloneObjects(idmap, db.LayerTableId, iMap, DuplicateRecordCloning.Replace, False)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        MessageBox.Show("Error while open file:" + dwgpath + vbLf + ex.Message)
                    End Try
                End If

                If dimstyle Then
                    Try
                        Dim bt1 As DimStyleTable = TryCast(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                        Dim idmap As ObjectIdCollection = New ObjectIdCollection

                        'chek and add dimstyle
                        Dim bt2 As DimStyleTable = TryCast(tr1.GetObject(acCurDbTmp.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                        For Each id As ObjectId In bt2
                            Dim obj As DimStyleTableRecord = TryCast(tr1.GetObject(id, OpenMode.ForRead, False), DimStyleTableRecord)
                            ' Unlike the layer loop, existing dimension styles are not reported.
                            If Not bt1.Has(obj.Name) Then
                                idmap.Add(id)
                                EDs.Princ("DimStyle is copied: " + obj.Name)
                            End If
                            obj.Dispose()
                        Next

                        Dim iMap As IdMapping = New IdMapping
                        acCurDbTmp.WblockCloneObjects(idmap, db.DimStyleTableId, iMap, DuplicateRecordCloning.Replace, False)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        MessageBox.Show("Error while open file:" + dwgpath + vbLf + ex.Message)
                    End Try
                End If

                If block Then
                    Try
                        Dim bt2 As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim idmap As ObjectIdCollection = New ObjectIdCollection

                        Dim bt3 As BlockTable = TryCast(tr1.GetObject(acCurDbTmp.BlockTableId, OpenMode.ForRead), BlockTable)
                        For Each id As ObjectId In bt3
                            Dim obj As BlockTableRecord = TryCast(tr1.GetObject(id, OpenMode.ForRead, False), BlockTableRecord)
                            ' Anonymous and layout blocks are skipped because their names are
                            ' generated per drawing.
                            If Not bt2.Has(obj.Name) AndAlso obj.IsAnonymous = False AndAlso obj.IsLayout = False Then
                                idmap.Add(id)
                            End If
                        Next

                        Dim iMap As IdMapping = New IdMapping
                        ' Ignore keeps the working database's own copy of any nested block or
                        ' other record that already exists.
                        acCurDbTmp.WblockCloneObjects(idmap, db.BlockTableId, iMap, DuplicateRecordCloning.Ignore, False)
                    Catch ex As Exception
                        MessageBox.Show("Error while open file:" + dwgpath + vbLf + ex.Message)
                    End Try
                End If
                tr1.Commit()
            End Using
            acCurDbTmp.CloseInput(True)
            acCurDbTmp.Dispose()
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Lấy ObjectId của một Block, nếu chưa tồn tại thì chèn vào Database
    ''' </summary>
    Public Function InitialBlockId(ByVal blockName As String, ByVal dwgpath As String,
                                   Optional ByVal indb As Database = Nothing) As ObjectId
        ' Works like the block import in InitialBlockFromFile but can target a database given by
        ' the caller, and clones with Ignore instead of Replace.
        Dim db As Database = If(indb Is Nothing, HostApplicationServices.WorkingDatabase, indb)
        Dim idBlock As ObjectId = ObjectId.Null
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            ' In a single-line If both statements after the colon belong to the condition, so only
            ' a live existing definition skips the import and jumps to the commit.
            If bt.Has(blockName) AndAlso bt(blockName).IsErased = False Then idBlock = bt(blockName) : GoTo Done
            EDs.Princ("Not Found block ind database: " + blockName + ". Try to find in dwgpath")

            Dim path As String = dwgpath
            ' A missing file returns ObjectId.Null.
            If System.IO.File.Exists(path) = False Then Return idBlock

            Dim acCurDbTmp As Database = New Database(False, True)
            Dim tempfile As String = TryReadFile(acCurDbTmp, path)
            Using tr1 As Transaction = acCurDbTmp.TransactionManager.StartTransaction
                Dim bt1 As BlockTable = TryCast(tr1.GetObject(acCurDbTmp.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim idmap As ObjectIdCollection = New ObjectIdCollection
                If bt1.Has(blockName) Then
                    idBlock = bt1(blockName)
                    idmap.Add(idBlock)
                    Dim iMap As IdMapping = New IdMapping
                    acCurDbTmp.WblockCloneObjects(idmap, db.BlockTableId, iMap, DuplicateRecordCloning.Ignore, False)
                    ' Translates the source id into the id in db; the block stays Null when the
                    ' file also lacks the name.
                    idBlock = iMap(idBlock).Value
                    EDs.Princ("Found block ind dwgpath: " + blockName)
                End If
                tr1.Commit()
            End Using
            acCurDbTmp.CloseInput(True)
            acCurDbTmp.Dispose()
            If System.IO.File.Exists(tempfile) Then System.IO.File.Delete(tempfile)
Done:
            tr.Commit()
        End Using
        Return idBlock
    End Function

    ''' <summary>
    ''' Lấy đối tượng BlockReference, nếu block đó chưa tồn tại thì tạo mới. Copy block từ bản vẽ kiểm tra.
    ''' </summary>
    Public Function InitialBlockDBS(ByVal blockName As String, ByVal p As Point3d,
                               ByVal angle As Double, ByVal scale As Scale3d) As DBObjectCollection
        ' Uses only a definition already in the working database and never reads a file; a missing
        ' or erased block gives an empty collection. The caller owns every returned object and
        ' must add it to the database or dispose it.
        Dim dbs As DBObjectCollection = New DBObjectCollection
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim bref As BlockReference = Nothing
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            'Initial block if not existed
            Dim idBlock As ObjectId = ObjectId.Null
            If bt.Has(blockName) AndAlso bt(blockName).IsErased = False Then
                idBlock = bt(blockName)
                bref = New BlockReference(p, idBlock)
                bref.ScaleFactors = scale
                bref.Rotation = angle
                ' Explode applies bref's transform, so the returned pieces are already at p with
                ' the given rotation and scale; bref itself is never added to the database.
                bref.Explode(dbs)
                Dim btr As BlockTableRecord = TryCast(idBlock.GetObject(OpenMode.ForRead), BlockTableRecord)
                If btr IsNot Nothing Then
                    For Each id As ObjectId In btr
                        Dim dbo As DBObject = id.GetObject(OpenMode.ForRead)
                        Dim atd As AttributeDefinition = TryCast(dbo, AttributeDefinition)
                        If atd IsNot Nothing Then
                            If Not atd.Constant Then
                                Dim atr As AttributeReference = New AttributeReference
                                ' Attribute references are added after the exploded pieces and are
                                ' placed with the same transform.
                                atr.SetAttributeFromBlock(atd, bref.BlockTransform)
                                dbs.Add(atr)
                            End If
                        End If
                    Next
                End If
            End If
            tr.Commit()
        End Using
        Return dbs
    End Function

    ''' <summary>
    ''' Only the center and height are set, and every other view property keeps its ViewTableRecord
    ''' default. CenterPoint is in display coordinates, which match world X and Y only in a plan
    ''' view of the WCS.
    ''' </summary>
    Public Sub ZoomCenter(ByVal ed As Editor, ByVal cen As Point3d, ByVal height As Double)
        Dim view As ViewTableRecord = New ViewTableRecord
        view.CenterPoint = New Point2d(cen.X, cen.Y)
        view.Height = height
        ed.SetCurrentView(view)
    End Sub

    ''' <summary>
    ''' Tìm ObjectId của một đối tượng trong Database
    ''' </summary>
    Public Function Search(db As Database, entryname As String, tp As TBType) As ObjectId
        ' Returns ObjectId.Null for a missing name, except in two cases: a missing dimension style
        ' falls back to the database's current one, and a missing linetype is first loaded from
        ' acad.lin.
        Dim id As ObjectId = ObjectId.Null
        Using tr As Transaction = db.TransactionManager.StartTransaction
            If tp = TBType.Block Then
                Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                If bt.Has(entryname) Then id = bt(entryname)
            ElseIf tp = TBType.TextStyle Then
                Dim bt As TextStyleTable = TryCast(tr.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                If bt.Has(entryname) Then id = bt(entryname)
            ElseIf tp = TBType.DimStyle Then
                Dim bt As DimStyleTable = TryCast(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                If bt.Has(entryname) Then
                    id = bt(entryname)
                Else
                    id = db.Dimstyle
                End If
            ElseIf tp = TBType.Layer Then
                Dim bt As LayerTable = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                If bt.Has(entryname) Then id = bt(entryname)
            ElseIf tp = TBType.LineType Then
                Dim bt As LinetypeTable = TryCast(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                If bt.Has(entryname) Then
                    id = bt(entryname)
                Else
                    Try
                        ' Loading adds a linetype record, so a lookup can write to db; that write
                        ' is kept by the commit below. A name that acad.lin lacks, or a failed
                        ' load, leaves Null.
                        db.LoadLineTypeFile(entryname, "acad.lin")
                        If bt.Has(entryname) Then id = bt(entryname)
                    Catch

                    End Try
                End If
            End If
            tr.Commit()
        End Using
        Return id
    End Function

    Public Sub AddRegApp(ByVal appname As String, Optional ByVal db As Database = Nothing)
        ' If(db, ...) uses the working database when no database is given.
        Using tr As Transaction = If(db, HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction()
            'Open the registered application table.
            Dim rgTable As RegAppTable = tr.GetObject(If(db, HostApplicationServices.WorkingDatabase).RegAppTableId, OpenMode.ForRead, False)

            ' A registered application name must exist before XData can be attached under it.
            ' UpgradeOpen runs only when a record is added, so the usual case stays read-only.
            If rgTable.Has(appname) = False Then
                rgTable.UpgradeOpen()
                Dim rgTableRec As New RegAppTableRecord()
                rgTableRec.Name = appname
                rgTable.Add(rgTableRec)
                tr.AddNewlyCreatedDBObject(rgTableRec, True)
            End If
            'Save the changes
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when the name no longer holds a definition in place. That covers a block that
    ''' was never defined, one purged and erased, and one renamed after the user agrees. It returns
    ''' False when the block is still referenced and renaming is declined or not allowed. eng picks
    ''' English or Vietnamese text.
    ''' </summary>
    Public Function PurgeBlock(ByVal BlockName As String, Optional ByVal RenameIfUnSuccess As Boolean = False, Optional ByVal eng As Boolean = True) As Boolean
        PurgeBlock = False
        Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
            If bt.Has(BlockName) Then
                Dim objIds As ObjectIdCollection = New ObjectIdCollection
                objIds.Add(bt.Item(BlockName))
                ' Purge removes from the collection every id that is still referenced, so an id
                ' left in it is an unreferenced definition that can be erased.
                db.Purge(objIds)
                If objIds.Count > 0 Then
                    For Each objID As ObjectId In objIds
                        Dim obj As DBObject = tr.GetObject(objID, OpenMode.ForWrite)
                        obj.Erase()
                    Next
                    PurgeBlock = True
                ElseIf RenameIfUnSuccess Then
                    ' GetRandomFileName returns an 8.3 name; dropping the dot leaves 11
                    ' characters, giving for example DOOR_ followed by 11 random characters.
                    Dim tempName As String = BlockName & "_" & System.IO.Path.GetRandomFileName.Replace(".", "")
                    If MessageBox.Show(If(eng, "Do you want to rename Block """ & BlockName & """ to """ & tempName & """?",
                         "Bạn có muốn đổi tên Block """ & BlockName & """ thành """ & tempName & """?"),
                            If(eng, "Can not purge that item - Tbls", "Không thể dọn dẹp được Block - Tbls"),
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
                        Dim btr As BlockTableRecord = TryCast(tr.GetObject(bt(BlockName), OpenMode.ForWrite), BlockTableRecord)
                        btr.Name = tempName
                        EDs.WriteLine("Block """ & BlockName & (If(eng, """ was renamed to """, """ đã được đổi thành """)) & tempName & """")
                        PurgeBlock = True
                    End If
                End If
            Else
                PurgeBlock = True
            End If
            tr.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Thêm một lớp vào Database
    ''' </summary>
    Public Function AddLayer(ByVal db As Database, ByVal layername As String, Optional ByVal isplottable As Boolean = True,
                             Optional ByVal colorIndex As Int16 = 0, Optional ByVal line As String = "CONTINUOUS",
                             Optional ByVal cmdecho As Boolean = False) As ObjectId
        ' Messages go to the active document's editor even when db belongs to another drawing.
        Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim idLayer As ObjectId = ObjectId.Null
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As LayerTable = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
            Try
                ' ValidateSymbolName throws on an illegal name. The Catch returns Null without a
                ' commit and also catches any failure while creating the record.
                SymbolUtilityServices.ValidateSymbolName(layername, False)
                If bt.Has(layername) Then
                    If cmdecho Then ed.WriteMessage(vbLf & "Layer ""{0}"" already exists.", layername)
                    ' An existing layer is returned as it is; its color, linetype and plot setting
                    ' are not changed to match the arguments.
                    idLayer = bt(layername)
                Else
                    Dim btr As New LayerTableRecord()
                    btr.Name = layername
                    ' Color index 0 is the default, so a call without colorIndex gives that index.
                    btr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, colorIndex)
                    btr.IsPlottable = isplottable
                    ' Search may load the linetype from acad.lin into db. When it is still
                    ' unavailable, the new layer keeps the record's default linetype.
                    Dim lto As ObjectId = Search(db, line, TBType.LineType)
                    EDs.Princ("id=" & lto.Handle.ToString)
                    If lto <> ObjectId.Null Then btr.LinetypeObjectId = lto
                    bt.UpgradeOpen()
                    idLayer = bt.Add(btr)
                    tr.AddNewlyCreatedDBObject(btr, True)
                    If cmdecho Then ed.WriteMessage(vbLf & "Layer ""{0}"" added.", layername)
                End If
            Catch
                If cmdecho Then ed.WriteMessage(vbLf & "Invalid layer name.")
                Return ObjectId.Null
            End Try
            tr.Commit()
        End Using
        Return idLayer
    End Function

    Public Function CurrentLayerId() As ObjectId
        Return HostApplicationServices.WorkingDatabase.Clayer
    End Function

    Public Function CurrentTextStyleId() As ObjectId
        Return HostApplicationServices.WorkingDatabase.Textstyle
    End Function

    Public Function CurrentDimStyleId() As ObjectId
        Return HostApplicationServices.WorkingDatabase.Dimstyle
    End Function

    Public Function AddTextStyle(ByVal textstylename As String, Optional ByVal font As String = "Arial.ttf", Optional ByVal cmdecho As Boolean = False) As ObjectId
        ' Always works on the active document's database. An existing style returns its id
        ' unchanged, ignoring font.
        Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As TextStyleTable = CType(tr.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
            Try
                SymbolUtilityServices.ValidateSymbolName(textstylename, False)
                If bt.Has(textstylename) Then
                    If cmdecho Then ed.WriteMessage(vbLf & "Textsyle ""{0}"" already exists.", textstylename)
                    ' Returning inside the Using disposes tr without a commit; nothing has been
                    ' written at that point.
                    Return bt(textstylename)
                End If
            Catch
                If cmdecho Then ed.WriteMessage(vbLf & "Invalid layer name.")
                Return ObjectId.Null
            End Try
            Dim btr As TextStyleTableRecord = New TextStyleTableRecord()
            btr.Name = textstylename
            ' FileName holds the font file; the default is Arial.ttf.
            btr.FileName = font
            bt.UpgradeOpen()

            Dim idDimStyle As ObjectId = bt.Add(btr)
            tr.AddNewlyCreatedDBObject(btr, True)
            If cmdecho Then ed.WriteMessage(vbLf & "Textsyle ""{0}"" added.", textstylename)

            tr.Commit()
            Return idDimStyle
        End Using
    End Function

    ''' <summary>
    ''' Uses the caller's open transaction and block table, so bt must belong to the database tr
    ''' works on. Writes iconPath\Name.bmp, with '*' in the name replaced by '_', and returns that
    ''' path only when an icon was saved. A missing or anonymous block, a block without an icon, or
    ''' any exception returns the literal at the end.
    ''' </summary>
    Public Function ExtractPreviewIcon(blkname As String, iconPath As String, ByVal tr As Transaction, ByVal bt As BlockTable) As String
        Try
            If bt.Has(blkname) Then
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(bt.Item(blkname), OpenMode.ForRead), BlockTableRecord)
                If btr.IsAnonymous = False Then
                    If Not System.IO.Directory.Exists(iconPath) Then System.IO.Directory.CreateDirectory(iconPath)
                    Dim fname As String = iconPath & "\" & btr.Name.Replace("*"c, "_"c) & ".bmp"
                    EDs.Princ("fname=" & blkname & " " & fname)
                    ' The old bitmap is deleted before checking for an icon, so a block without
                    ' one leaves no stale file behind.
                    If System.IO.File.Exists(fname) Then System.IO.File.Delete(fname)
                    If btr.HasPreviewIcon Then
                        btr.PreviewIcon.Save(fname)
                        Return fname
                    Else
                        EDs.Princ("btr.HasPreviewIcon=false")
                    End If
                End If
            End If
        Catch ex As Exception
            EDs.WriteLine(ex.Message)
        End Try
        Return ""
    End Function

    Public Function PreviewIconSave(blkname As String, bmppath As String, kpath As String, kname As String, def As String,
                 Optional suffix As String = "") As Boolean
        Dim flag As Boolean = False
        Dim filepath As String = Regs.Get(kpath, kname, def)
        If Not System.IO.File.Exists(filepath) Then Return False

        Dim acCurDbTmp As Database = New Database(False, True)
        Dim tempfile As String = TryReadFile(acCurDbTmp, filepath)
        Using tr As Transaction = acCurDbTmp.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(tr.GetObject(acCurDbTmp.BlockTableId, OpenMode.ForRead), BlockTable)
            If bt.Has(blkname) Then
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(bt.Item(blkname), OpenMode.ForRead), BlockTableRecord)
                If btr.IsAnonymous = False Then
                    If Not System.IO.Directory.Exists(bmppath) Then System.IO.Directory.CreateDirectory(bmppath)
                    Dim fname As String = bmppath & "\" & btr.Name.Replace("*"c, "_"c) & suffix & ".bmp"
                    If System.IO.File.Exists(fname) Then System.IO.File.Delete(fname)
                    If btr.HasPreviewIcon Then
                        btr.PreviewIcon.Save(fname)
                        flag = True
                    Else
                        EDs.Princ("btr.HasPreviewIcon=false")
                    End If
                End If
            End If
            tr.Commit()
        End Using
        acCurDbTmp.Dispose()
        ' The temp copy exists only when TryReadFile had to copy the drawing.
        If System.IO.File.Exists(tempfile) Then System.IO.File.Delete(tempfile)
        Return flag
    End Function

    Public Function PreviewIconSave(blkname As String, bmppath As String, Optional ByVal suffix As String = "") As Boolean
        ' Same as the file-based overload, but it reads the block from the working database; no
        ' file is opened.
        Dim flag As Boolean = False
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim bt As BlockTable = TryCast(tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
            If bt.Has(blkname) Then
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(bt.Item(blkname), OpenMode.ForRead), BlockTableRecord)
                If btr.IsAnonymous = False Then
                    If Not System.IO.Directory.Exists(bmppath) Then System.IO.Directory.CreateDirectory(bmppath)
                    Dim fname As String = bmppath & "\" & btr.Name.Replace("*"c, "_"c) & suffix & ".bmp"
                    If System.IO.File.Exists(fname) Then System.IO.File.Delete(fname)
                    If btr.HasPreviewIcon Then
                        btr.PreviewIcon.Save(fname)
                        flag = True
                    Else
                        EDs.Princ("btr.HasPreviewIcon=false")
                    End If
                End If
            End If
            tr.Commit()
        End Using
        Return flag
    End Function

End Module
End Namespace
