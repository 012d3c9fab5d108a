Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports sxcad.EDs
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD
Imports System.IO
Namespace Mat_Bang_Dam
Module Tbls
    ''' <summary>
    ''' Copies layers, dimension styles and blocks from the template drawing embedded in the
    ''' resources. InitialDWG takes a path, so the bytes go through a temporary .dwg file.
    ''' </summary>
    Sub InitContents()
        Try
            ' Lấy đường dẫn tạm thời
            Dim tempFile = GetTempFileName() & ".dwg"

            ' Ghi tài nguyên vào file tạm
            File.WriteAllBytes(tempFile, My.Resources.ThuVien)
            Try
                InitialDWG(tempFile, True, True)
            Finally
                ' Xóa file tạm nếu không cần
                File.Delete(tempFile)
            End Try
        Catch ex As System.Exception
            Dim doc = Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike Path.GetTempFileName, no file is created. This is only a unique path in the temp
    ''' folder with no extension, so callers append the extension their reader needs.
    ''' </summary>
    Public Function GetTempFileName() As String
        Dim tempPath As String = Path.GetTempPath()
        Return Path.Combine(tempPath, Guid.NewGuid().ToString())
    End Function
    ''' <summary>
    ''' A linetype missing from the drawing is first tried through Search, which loads from
    ''' acad.lin. If that fails, it is loaded from the linetype file embedded in the resources. The
    ''' entity is changed only when the linetype ends up in the table.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub SetLinetype(e As Entity, def As String)
        Dim db = HostApplicationServices.WorkingDatabase
        Dim id As ObjectId = Tbls.Search(db, def, TBType.LineType)
        If id = ObjectId.Null Then
            Dim tempFile = GetTempFileName() & ".lin"
            Try
                ' Ghi tài nguyên vào file tạm
                File.WriteAllBytes(tempFile, My.Resources.acad)
                db.LoadLineTypeFile(def, tempFile)
                ' Xóa file tạm nếu không cần
                id = Tbls.Search(db, def, TBType.LineType)
            Catch
            Finally
                Try
                    File.Delete(tempFile)
                Catch
                End Try
            End Try
        End If

        If id <> ObjectId.Null Then
            e.Linetype = def
        End If
    End Sub
    Public Sub SetTextStyle(e As Entity, Optional def As String = "Standard")
        ' An entity not yet appended has no database, so the working database is used instead.
        Dim db = CType(e, DBObject).Database
        If db Is Nothing Then db = HostApplicationServices.WorkingDatabase

        Dim txt = TryCast(e, DBText)
        Dim id As ObjectId = Tbls.Search(db, def, TBType.TextStyle)
        ' Only DBText takes the style. Other entities and missing styles leave the entity
        ' unchanged.
        If txt IsNot Nothing AndAlso id <> ObjectId.Null Then
            txt.TextStyleId = id
        End If
    End Sub
    ''' <summary>
    ''' An existing block of the same name is returned without reading the file. If reading or
    ''' inserting fails, an alert is shown and ObjectId.Null is returned.
    ''' </summary>
    Public Function InsertDWGAsBlock(ByVal fileName As String, ByVal blockName As String) As ObjectId
        ' Get the current document, its Database and Editor
        Dim doc As Document =
        Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' Lock the document and start a transaction
        Dim blkId As ObjectId = ObjectId.Null
        Using doc.LockDocument()
            Using tr As Transaction =
            db.TransactionManager.StartTransaction()
                ' Check whether the block already exists in the Blocks table
                Dim bt As BlockTable =
                    tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                If bt.Has(blockName) Then
                    blkId = bt(blockName)
                Else
                    ' Load the drawing into a database and get its objectId

                    Using sourceDb As New Database(False, True)
                        Try
                            ' Opening for shared read lets a drawing that is open elsewhere still
                            ' be read.
                            sourceDb.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, True, "")
                            ' Insert the drawing as a block into the destination
                            ' database
                            blkId = db.Insert(blockName, sourceDb, False)
                            ed.WriteMessage(vbLf & "SUCCESS: " & blockName)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            Application.ShowAlertDialog(ex.Message)
                        End Try
                    End Using
                End If
                tr.Commit()
            End Using
        End Using
        Return blkId
    End Function

    ''' <summary>
    ''' Returns the linetype of the entity's layer, not the entity's own linetype. Falls back to
    ''' "Continuous" when any lookup throws.
    ''' </summary>
    Public Function LayerLineType(e As Entity) As String
        Dim def = "Continuous"
        Try
            Using t = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim layerRecord = TryCast(t.GetObject(e.LayerId, OpenMode.ForRead), LayerTableRecord)
                Dim linetypeId As ObjectId = layerRecord.LinetypeObjectId
                Dim linetypeRecord = TryCast(t.GetObject(linetypeId, OpenMode.ForRead), LinetypeTableRecord)

                Dim lineTypeName As String = linetypeRecord.Name
                def = lineTypeName
                t.Commit()
            End Using
        Catch
        End Try
        Return def
    End Function
    ''' <summary>
    ''' Returns the layer's color index, or 7 when any lookup throws.
    ''' </summary>
    Public Function LayerColorIndex(e As Entity) As Integer
        Dim def = 7
        Try
            Using t = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim layerRecord = TryCast(t.GetObject(e.LayerId, OpenMode.ForRead), LayerTableRecord)
                Dim layerColor As Color = layerRecord.Color
                def = layerColor.ColorIndex
                t.Commit()
            End Using
        Catch
        End Try
        Return def
    End Function
    ''' <summary>
    ''' Creates the layer with AddLayer defaults when it is missing. The entity keeps its layer if
    ''' the name is invalid.
    ''' </summary>
    Public Sub SetLayer(ent As Entity, la As String)
        Dim id = AddLayer(HostApplicationServices.WorkingDatabase, la)
        Try
            If ent IsNot Nothing AndAlso id <> ObjectId.Null Then
                ent.LayerId = id
            End If
        Catch ex As System.Exception
            Princ("SetLayer Error: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the layers that are locked now, in the form UnLockLayers and LockLayers take.
    ''' </summary>
    Public Function LockedLayers() As ObjectIdCollection
        Dim result As New ObjectIdCollection
        Using Trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            Dim LayerTable As LayerTable = TryCast(Trans.GetObject(HostApplicationServices.WorkingDatabase.LayerTableId, OpenMode.ForRead), LayerTable)
            For Each Layer As ObjectId In LayerTable
                Dim LayerTableRecord As LayerTableRecord = TryCast(Trans.GetObject(Layer, OpenMode.ForRead), LayerTableRecord)
                If LayerTableRecord.IsLocked Then
                    result.Add(Layer)
                End If
            Next
            Trans.Commit()
        End Using
        Return result
    End Function
    Public Sub UnLockLayers(lockedlayers As ObjectIdCollection)
        If lockedlayers.Count = 0 Then Exit Sub
        Using Trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            For Each Layer As ObjectId In lockedlayers
                Try
                    ' Opens even erased records and layers that are locked. A layer that still
                    ' fails is skipped, so the rest are still unlocked.
                    Dim LayerTableRecord As LayerTableRecord = TryCast(Trans.GetObject(Layer, OpenMode.ForWrite, True, True), LayerTableRecord)
                    LayerTableRecord.IsLocked = False
                Catch
                End Try
            Next
            Trans.Commit()
        End Using
    End Sub
    Public Sub LockLayers(lockedlayers As ObjectIdCollection)
        If lockedlayers.Count = 0 Then Exit Sub
        Using Trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            For Each Layer As ObjectId In lockedlayers
                ' No per-layer guard here. One failure throws before Commit, so no layer in the
                ' list is locked.
                Dim LayerTableRecord As LayerTableRecord = TryCast(Trans.GetObject(Layer, OpenMode.ForWrite), LayerTableRecord)
                LayerTableRecord.IsLocked = True
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Reads the drawing in place first. If that throws, it reads a copy in the temp folder
    ''' instead. The return value is the copy's path, or an empty string when no copy was made.
    ''' Callers delete that path only after CloseInput. A failure on the copy propagates.
    ''' </summary>
    Public Function TryReadFile(db As Database, dwgpath As String) As String
        Dim tempPath As String = ""
        ' Đọc bản vẽ
        Try
            db.ReadDwgFile(dwgpath, System.IO.FileShare.Read, True, "")
        Catch ex As System.Exception
            Princ("TryReadFile: " & ex.Message, "")
            tempPath = GetTempFileName()
            File.Copy(dwgpath, tempPath, True)
            db.ReadDwgFile(tempPath, System.IO.FileShare.Read, True, "")
        End Try
        Return tempPath
    End Function
    ''' <summary>
    ''' Sorted names of named blocks only. Layouts and anonymous blocks are excluded. The list is
    ''' empty when the file does not exist.
    ''' </summary>
    Public Function GetAllBlock(filepath As String) As List(Of String)
        Dim result As New List(Of String)
        If Not File.Exists(filepath) Then Return result
        Using db As New Database(False, True)

        Dim tempPath As String = TryReadFile(db, filepath)
        ' Tạo một đối tượng BlockTableRecord để lưu trữ các khối
        Dim blockRecord As BlockTableRecord = Nothing
        ' Bắt đầu một transaction để đọc bản vẽ
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            ' Mở bảng Block trong bản vẽ
            Dim blockTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

            ' Tạo một đối tượng để lưu trữ các ID của khối
            Dim blockIdCollection As New ObjectIdCollection()

            ' Duyệt qua tất cả các khối trong bản vẽ và thêm tên của mỗi khối vào danh sách kết quả
            For Each blockTableRecordId As ObjectId In blockTbl
                blockRecord = TryCast(trans.GetObject(blockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                ' Nếu khối không phải là một layout và không phải là một khối ẩn danh
                If blockRecord IsNot Nothing AndAlso
                    Not blockRecord.IsLayout AndAlso
                    Not blockRecord.IsAnonymous Then
                    result.Add(blockRecord.Name)
                End If
            Next
            result.Sort()

            ' Kết thúc transaction mà không lưu thay đổi
            trans.Commit()
        End Using
        ' CloseInput(True) reads in every object and releases the file, so the temporary copy can
        ' be deleted next.
        db.CloseInput(True)
        If File.Exists(tempPath) Then
            File.Delete(tempPath)
        End If
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Exact match ignoring case, e.g. the filter "door" matches "DOOR" but not "DOOR2".
    ''' </summary>
    Public Function GetAllBlock(filepath As String, filter As String) As List(Of String)
        Dim result = GetAllBlock(filepath)

        Return result.Where(Function(x) x.ToUpper = filter.ToUpper).ToList
    End Function
    ''' <summary>
    ''' The reference is placed at the origin with unit scale and no attributes, and is not appended
    ''' anywhere.
    ''' </summary>
    Public Function InitialBlockFromFile(blockName As String, filepath As String) As BlockReference
        Dim blockId = InitialBlockId(blockName, filepath)
        If blockId = ObjectId.Null Then Return Nothing

        Dim blockRef As New BlockReference(Point3d.Origin, blockId)
        Return blockRef
    End Function
    ''' <summary>
    ''' Tries the paths in order and stops at the first that yields a reference. atrs ends up
    ''' holding the attributes from the last attempt. With three paths, at most three attempts are
    ''' made.
    ''' </summary>
    Public Function InitialBlockFromFiles(blockName As String, p As Point3d, ByRef atrs As List(Of AttributeReference), filepaths As List(Of String), angle As Double, scale As Double) As BlockReference
        If filepaths.Count = 0 Then Return Nothing
        Dim index As Integer = 0
        Dim block As BlockReference = InitialBlockFromFile(blockName, atrs, filepaths(index), p, angle, scale)
        Do While block Is Nothing AndAlso index < filepaths.Count - 1
            index += 1
            block = InitialBlockFromFile(blockName, atrs, filepaths(index), p, angle, scale)
        Loop
        Return block
    End Function
    Public Function InitialBlockFromFile(blockName As String, filepath As String, p As Point3d, Optional angle As Double = 0, Optional scale As Double = 1) As BlockReference
        Dim atrs As New List(Of AttributeReference)
        Return InitialBlockFromFile(blockName, atrs, filepath, p, angle, scale)
    End Function
    ''' <summary>
    ''' The ByRef list is replaced on every call, so anything the caller put in atrs is dropped. An
    ''' undeleted block of that name in the drawing wins over the file. The returned reference and
    ''' its attribute references belong to no database, so the caller must append them itself.
    ''' </summary>
    Public Function InitialBlockFromFile(blockName As String, ByRef atrs As List(Of AttributeReference), filepath As String, p As Point3d, Optional angle As Double = 0, Optional scale As Double = 1) As BlockReference
        atrs = New List(Of AttributeReference)
        Dim db = HostApplicationServices.WorkingDatabase
        Dim block As BlockReference = Nothing
        ' Bắt đầu transaction
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            ' Truy cập vào bảng các khối
            Dim blockTbl As BlockTable = TryCast(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            ' Kiểm tra xem khối đã tồn tại hay chưa
            Dim blockF As ObjectId = ObjectId.Null
            'Kiểm tra trong bản vẽ hiện tại
            If blockTbl.Has(blockName) AndAlso Not blockTbl(blockName).IsErased Then
                blockF = blockTbl(blockName)
            Else
                ' Kiểm tra trong bản vẽ khác
                If Not File.Exists(filepath) Then Return block
                Dim db2 = New Database(False, True)
                Dim tempPath = TryReadFile(db2, filepath)
                Using transaction2 As Transaction = db2.TransactionManager.StartTransaction()
                    ' Mở bảng Block trong bản vẽ
                    Dim blockTable2 As BlockTable = TryCast(transaction2.GetObject(db2.BlockTableId, OpenMode.ForRead), BlockTable)

                    ' Tạo một đối tượng để lưu trữ các ID của khối
                    Dim blockIdCollection As New ObjectIdCollection()

                    If blockTable2.Has(blockName) Then
                        blockF = blockTable2(blockName)
                        blockIdCollection.Add(blockF)
                        Dim mapping As New IdMapping()
                        ' The source id must be mapped to the id of the clone, because the id from
                        ' db2 is not valid in the current drawing.
                        db2.WblockCloneObjects(blockIdCollection, db.BlockTableId, mapping, DuplicateRecordCloning.Replace, False)
                        '' Ánh xạ ID của khối từ bản vẽ db2 sang bản vẽ hiện tại db
                        blockF = mapping.Item(blockF).Value
                    End If
                End Using
                db2.CloseInput(True)
                db2.Dispose()
                If File.Exists(tempPath) Then
                    File.Delete(tempPath)
                End If
            End If

            If blockF <> ObjectId.Null Then

                ' Tạo một tham chiếu đến khối trong bản vẽ hiện tại
                block = New BlockReference(p, blockF)

                ' Đặt tỷ lệ và xoay (nếu cần)
                block.ScaleFactors = New Scale3d(scale)
                ' Scale and rotation must be set before the attributes are built below, because
                ' SetAttributeFromBlock places each attribute through block.BlockTransform;
                ' setting them later would leave the attributes at unit scale and zero rotation.
                block.Rotation = angle
                ' Only non-constant attribute definitions get an AttributeReference. Constant ones
                ' are drawn from the definition itself.
                Dim btr As BlockTableRecord = TryCast(blockF.GetObject(OpenMode.ForRead), BlockTableRecord)
                ' Thêm thuộc tính (nếu cần)
                If btr IsNot Nothing Then

                    ' Lặp qua tất cả các đối tượng trong khối
                    For Each objId As ObjectId In btr
                        ' Mở đối tượng ở chế độ đọc
                        Dim dbObj As DBObject = objId.GetObject(OpenMode.ForRead)

                        ' Kiểm tra xem đối tượng có phải là AttributeDefinition hay không
                        Dim attDef As AttributeDefinition = TryCast(dbObj, AttributeDefinition)

                        ' Nếu đối tượng là AttributeDefinition và không phải là hằng số
                        If attDef IsNot Nothing AndAlso Not attDef.Constant Then
                            ' Tạo một AttributeReference mới
                            Dim attRef As New AttributeReference()

                            ' Thiết lập thuộc tính của AttributeReference
                            attRef.SetAttributeFromBlock(attDef, block.BlockTransform)

                            ' Thêm AttributeReference vào danh sách
                            atrs.Add(attRef)
                        End If
                    Next
                End If
            End If
            ' Kết thúc transaction
            trans.Commit()
        End Using
        Return block
    End Function
    ''' <summary>
    ''' Copies only table entries whose names are absent from the working drawing, so existing
    ''' layers, dimension styles and blocks are never changed. Each section reports its own error
    ''' and the next section still runs.
    ''' </summary>
    Public Sub InitialDWG(dwgpath As String, Optional dimstyle As Boolean = True, Optional layer As Boolean = True, Optional block As Boolean = True)
        Dim dwgFile As String = dwgpath

        ' Mở bản vẽ chứa các khối
        If Not File.Exists(dwgFile) Then
            Exit Sub
        End If

        Dim db = HostApplicationServices.WorkingDatabase
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Using sourceDb As New Database(False, True)
            ' No temporary-copy fallback here, so a drawing that cannot be read throws out of this
            ' method.
            sourceDb.ReadDwgFile(dwgpath, System.IO.FileShare.Read, True, "")

            ' Bắt đầu một transaction để đọc bản vẽ
            Using transaction2 As Transaction = sourceDb.TransactionManager.StartTransaction()

                ' Bảng Layer

                If layer Then
                    Try
                        ' Mở bảng Layer trong bản vẽ
                        Dim layerTbl As LayerTable = TryCast(trans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                        Dim layerIds As New ObjectIdCollection()

                        Dim layerTable2 As LayerTable = TryCast(transaction2.GetObject(sourceDb.LayerTableId, OpenMode.ForRead), LayerTable)

                        For Each layerId As ObjectId In layerTable2
                            Dim layerTableRecord2 As LayerTableRecord = TryCast(transaction2.GetObject(layerId, OpenMode.ForRead, False), LayerTableRecord)
                            If Not layerTbl.Has(layerTableRecord2.Name) Then
                                layerIds.Add(layerId)
                                Princ("Layer is copied: " & layerTableRecord2.Name, "")
                            Else
                                Princ("Layer is exists: " & layerTableRecord2.Name, "")
                            End If
                            layerTableRecord2.Dispose()
                        Next
                        Dim MyIdMapping As IdMapping = New IdMapping()
                        ' Replace never overwrites anything here, because only names absent from
                        ' the target were collected.
                        sourceDb.WblockCloneObjects(layerIds, db.LayerTableId, MyIdMapping, DuplicateRecordCloning.Replace, False)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        System.Windows.Forms.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
                    End Try
                End If

                '' Bảng Dimstyle

                If dimstyle Then
                    Try
                        ' Mở bảng DimStyle trong bản vẽ
                        Dim dimStyleTbl As DimStyleTable = TryCast(trans.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                        ' Tạo một đối tượng để lưu trữ các ID của DimStyle
                        Dim dimStyleIds As New ObjectIdCollection()
                        Dim dimStyleTable2 As DimStyleTable = TryCast(transaction2.GetObject(sourceDb.DimStyleTableId, OpenMode.ForRead), DimStyleTable)

                        ' Duyệt qua tất cả các dimstyle trong bản vẽ nguồn và thêm ID của mỗi dimstyle vào danh sách dimStyleIds
                        For Each dimStyleId As ObjectId In dimStyleTable2
                            ' Mở đối tượng DimStyleTableRecord ở chế độ đọc
                            Dim dimStyleRecord As DimStyleTableRecord = TryCast(transaction2.GetObject(dimStyleId, OpenMode.ForRead, False), DimStyleTableRecord)

                            ' Nếu DimStyle không có trong bản vẽ hiện tại, thêm ID của nó vào danh sách ID cần sao chép
                            If Not dimStyleTbl.Has(dimStyleRecord.Name) Then
                                dimStyleIds.Add(dimStyleId)
                                Princ("DimStyle is copied: " & dimStyleRecord.Name, "")
                            End If
                            dimStyleRecord.Dispose()
                        Next

                        Dim MyIdMapping As IdMapping = New IdMapping()
                        sourceDb.WblockCloneObjects(dimStyleIds, db.DimStyleTableId, MyIdMapping, DuplicateRecordCloning.Replace, False)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        System.Windows.Forms.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
                    End Try
                End If

                '' Bảng Block

                If block Then
                    Try
                        ' Mở bảng Block trong bản vẽ hiện tại
                        Dim blockTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

                        ' Tạo một đối tượng để lưu trữ các ID của khối
                        Dim blockIdCollection As New ObjectIdCollection()
                        ' Mở bảng Block trong bản vẽ nguồn
                        Dim blockTable2 As BlockTable = TryCast(transaction2.GetObject(sourceDb.BlockTableId, OpenMode.ForRead), BlockTable)

                        ' Duyệt qua tất cả các khối trong bản vẽ và thêm ID của mỗi khối vào đối tượng blockIdCollection
                        For Each blockTableRecordId As ObjectId In blockTable2
                            Dim blockTableRecord2 As BlockTableRecord = TryCast(transaction2.GetObject(blockTableRecordId, OpenMode.ForRead, False), BlockTableRecord)
                            ' Nếu khối chưa có, không phải là một khối ẩn danh và không phải là một layout
                            If Not blockTbl.Has(blockTableRecord2.Name) AndAlso
                    Not blockTableRecord2.IsAnonymous AndAlso
                    Not blockTableRecord2.IsLayout Then
                                blockIdCollection.Add(blockTableRecordId)
                            End If
                        Next
                        Dim MyIdMapping As IdMapping = New IdMapping()
                        ' This section catches every exception, while the layer and dimension
                        ' style sections catch only AutoCAD runtime exceptions.
                        sourceDb.WblockCloneObjects(blockIdCollection, db.BlockTableId, MyIdMapping, DuplicateRecordCloning.Ignore, False)
                    Catch ex As System.Exception
                        System.Windows.Forms.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
                    End Try
                End If

                ' Kết thúc transaction mà không lưu thay đổi
                transaction2.Commit()
            End Using

            sourceDb.CloseInput(True)
            End Using
            ' Kết thúc transaction
            trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same lookup order as InitialBlockFromFile: an undeleted block in the target database first,
    ''' then a copy from dwgpath. Returns Null when neither has the name.
    ''' </summary>
    Public Function InitialBlockId(blockName As String, dwgpath As String, Optional indb As Database = Nothing) As ObjectId
        Dim db = If(indb Is Nothing, HostApplicationServices.WorkingDatabase, indb)
        Dim result As ObjectId = ObjectId.Null
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blockTbl As BlockTable = TryCast(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            ' Kiểm tra xem khối đã tồn tại hay chưa
            If blockTbl.Has(blockName) AndAlso Not blockTbl(blockName).IsErased Then
                result = blockTbl(blockName)
            Else
                Princ("Not Found block ind database: " & blockName & ". Try to find in dwgpath", "")

                Dim tempFile = dwgpath
                If Not File.Exists(tempFile) Then Return result
                Dim sourceDb = New Database(False, True)
                Dim keyrclose As String = TryReadFile(sourceDb, tempFile)

                ' Bắt đầu một transaction để đọc bản vẽ
                Using transaction2 As Transaction = sourceDb.TransactionManager.StartTransaction()
                    ' Mở bảng Block trong bản vẽ
                    Dim blockTable2 As BlockTable = TryCast(transaction2.GetObject(sourceDb.BlockTableId, OpenMode.ForRead), BlockTable)

                    ' Tạo một đối tượng để lưu trữ các ID của khối
                    Dim blockIdCollection As New ObjectIdCollection()

                    If blockTable2.Has(blockName) Then
                        result = blockTable2(blockName)
                        blockIdCollection.Add(result)
                        Dim mapping As New IdMapping()
                        ' Ignore keeps any record of the same name already in the target instead
                        ' of overwriting it.
                        sourceDb.WblockCloneObjects(blockIdCollection, db.BlockTableId, mapping, DuplicateRecordCloning.Ignore, False)
                        '' Ánh xạ ID của khối từ bản vẽ sourceDb sang bản vẽ hiện tại db
                        result = mapping.Item(result).Value
                        Princ("Found block ind dwgpath: " & blockName, "")
                    End If

                    ' Kết thúc transaction mà không lưu thay đổi
                    transaction2.Commit()
                End Using
                sourceDb.CloseInput(True)
                sourceDb.Dispose()
                If File.Exists(keyrclose) Then
                    File.Delete(keyrclose)
                End If

            End If
            trans.Commit()
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Works only for a block already in the drawing and not erased. Otherwise the collection is
    ''' empty. Attribute references are appended after the exploded entities.
    ''' </summary>
    Public Function InitialBlockDBS(blockName As String, p As Point3d, angle As Double, scale As Scale3d) As DBObjectCollection
        Dim result As New DBObjectCollection
        Dim db = HostApplicationServices.WorkingDatabase
        Dim blockRef As BlockReference = Nothing
        ' Bắt đầu transaction
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            ' Truy cập vào bảng các khối
            Dim blockTbl As BlockTable = TryCast(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            ' Kiểm tra xem khối đã tồn tại hay chưa
            Dim blockF As ObjectId = ObjectId.Null
            If blockTbl.Has(blockName) AndAlso Not blockTbl(blockName).IsErased Then
                blockF = blockTbl(blockName)
                ' Tạo một tham chiếu đến khối trong bản vẽ hiện tại
                blockRef = New BlockReference(p, blockF)

                ' Đặt tỷ lệ và xoay (nếu cần)
                blockRef.ScaleFactors = scale
                blockRef.Rotation = angle
                ' Explode runs after scale and rotation are set, so the pieces come out
                ' transformed. The results are not added to any database.
                blockRef.Explode(result)
                Dim btr As BlockTableRecord = TryCast(blockF.GetObject(OpenMode.ForRead), BlockTableRecord)
                ' Thêm thuộc tính (nếu cần)
                If btr IsNot Nothing Then

                    ' Lặp qua tất cả các đối tượng trong khối
                    For Each objId As ObjectId In btr
                        ' Mở đối tượng ở chế độ đọc
                        Dim dbObj As DBObject = objId.GetObject(OpenMode.ForRead)

                        ' Kiểm tra xem đối tượng có phải là AttributeDefinition hay không
                        Dim attDef As AttributeDefinition = TryCast(dbObj, AttributeDefinition)

                        ' Nếu đối tượng là AttributeDefinition và không phải là hằng số
                        If attDef IsNot Nothing AndAlso Not attDef.Constant Then
                            ' Tạo một AttributeReference mới
                            Dim attRef As New AttributeReference()

                            ' Thiết lập thuộc tính của AttributeReference
                            attRef.SetAttributeFromBlock(attDef, blockRef.BlockTransform)

                            ' Thêm AttributeReference vào kết quả
                            result.Add(attRef)
                        End If
                    Next
                End If
            End If
            ' Kết thúc transaction
            trans.Commit()
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Only the center and height are set. The other view values are those of a new
    ''' ViewTableRecord.
    ''' </summary>
    Public Sub ZoomCenter(ed As Editor, cen As Point3d, height As Double)
        Dim view As New ViewTableRecord()
        view.CenterPoint = New Point2d(cen.X, cen.Y)
        view.Height = height
        ed.SetCurrentView(view)
    End Sub
    Public Enum TBType
        Block
        TextStyle
        DimStyle
        Layer
        LineType
    End Enum
    ''' <summary>
    ''' Returns ObjectId.Null for a missing entry, except for the dimension style and linetype cases
    ''' handled below.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Search(db As Database, entryname As String, tp As TBType) As ObjectId
        Dim result As ObjectId = ObjectId.Null
        Using Transaction = db.TransactionManager.StartTransaction
            If tp = TBType.Block Then
                Dim blocks As BlockTable = TryCast(Transaction.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                If blocks.Has(entryname) Then result = blocks(entryname)
            ElseIf tp = TBType.TextStyle Then
                Dim textstyles As TextStyleTable = TryCast(Transaction.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                If textstyles.Has(entryname) Then result = textstyles(entryname)
            ElseIf tp = TBType.DimStyle Then
                Dim dimstyles As DimStyleTable = TryCast(Transaction.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                If dimstyles.Has(entryname) Then
                    result = dimstyles(entryname)
                Else
                    ' Dimension styles never return Null for a missing name. They fall back to the
                    ' drawing's current dimension style.
                    result = db.Dimstyle
                End If
            ElseIf tp = TBType.Layer Then
                Dim layerTbl As LayerTable = TryCast(Transaction.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                If layerTbl.Has(entryname) Then result = layerTbl(entryname)
            ElseIf tp = TBType.LineType Then
                Dim linetables As LinetypeTable = TryCast(Transaction.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                If linetables.Has(entryname) Then
                    result = linetables(entryname)
                Else
                    Try
                        ' A bare file name, so the host resolves acad.lin on its support paths. A
                        ' load failure leaves result Null.
                        db.LoadLineTypeFile(entryname, "acad.lin")
                        If linetables.Has(entryname) Then result = linetables(entryname)
                    Catch
                    End Try
                End If
            End If
            Transaction.Commit()
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Does nothing when the name is already registered. An application name must be registered
    ''' before XData under that name can be attached.
    ''' </summary>
    Public Sub AddRegApp(appname As String, Optional db As Database = Nothing)
        Using trans As Transaction = (If(db, HostApplicationServices.WorkingDatabase)).TransactionManager.StartTransaction()
            Dim rat As RegAppTable = CType(trans.GetObject((If(db, HostApplicationServices.WorkingDatabase)).RegAppTableId, OpenMode.ForRead, False), RegAppTable)
            If Not rat.Has(appname) Then
                rat.UpgradeOpen()
                Dim ratr As RegAppTableRecord = New RegAppTableRecord()
                ratr.Name = appname
                rat.Add(ratr)
                trans.AddNewlyCreatedDBObject(ratr, True)
            End If

            trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Returns True when the name is absent, when the block was purged, or when it was renamed.
    ''' Returns False when it is still in use and no rename happened. eng picks English or
    ''' Vietnamese prompts.
    ''' </summary>
    Function PurgeBlock(BlockName As String, Optional RenameIfUnSuccess As Boolean = False, Optional eng As Boolean = True) As Boolean
        PurgeBlock = False
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim trans As Transaction = db.TransactionManager.StartTransaction()
        Using trans
            Dim blockTbl As BlockTable = TryCast(trans.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
            If blockTbl.Has(BlockName) Then
                Dim objidcollection As ObjectIdCollection = New ObjectIdCollection
                objidcollection.Add(blockTbl.Item(BlockName))
                ' Purge removes from the collection every id that cannot be purged, such as a
                ' block still referenced. Whatever is left is safe to erase.
                db.Purge(objidcollection)
                If objidcollection.Count > 0 Then
                    For Each item As ObjectId In objidcollection
                        Dim dbObj As DBObject = trans.GetObject(item, OpenMode.ForWrite)
                        dbObj.Erase()
                    Next
                    PurgeBlock = True
                Else
                    If RenameIfUnSuccess Then
                        ' GetRandomFileName gives an 8.3 name of 12 characters. With the dot
                        ' removed, 11 characters are appended, e.g. "DOOR" becomes "DOOR_" plus 11
                        ' random characters.
                        Dim randomName = BlockName & "_" & System.IO.Path.GetRandomFileName.Replace(".", "")
                        If System.Windows.Forms.MessageBox.Show(If(eng, "Do you want to rename Block """ & BlockName & """ to """ & randomName & """?", "Bạn có muốn đổi tên Block """ & BlockName & """ thành """ & randomName & """?"), If(eng, "Can not purge that item - Tbls", "Không thể dọn dẹp được Block - Tbls"), System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.OK Then
                            Dim block As BlockTableRecord = TryCast(trans.GetObject(blockTbl(BlockName), OpenMode.ForWrite), BlockTableRecord)
                            block.Name = randomName
                            WriteLine("Block """ & BlockName & If(eng, """ was renamed to """, """ đã được đổi thành """) & randomName & """", "")
                            PurgeBlock = True
                        End If
                    End If
                End If
            Else
                PurgeBlock = True
            End If
            trans.Commit()
        End Using
    End Function
    ''' <summary>
    ''' An existing layer is returned as it is, and the color, plot and linetype arguments are
    ''' ignored. An invalid name returns ObjectId.Null.
    ''' </summary>
    Public Function AddLayer(db As Database, layername As String, Optional isplottable As Boolean = True, Optional colorIndex As Short = 0, Optional line As String = "CONTINUOUS", Optional cmdecho As Boolean = False) As ObjectId
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable = DirectCast(acTrans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
            Dim newLayerId As ObjectId = ObjectId.Null
            Try
                SymbolUtilityServices.ValidateSymbolName(layername, False)
                ' Verify the name is not already used
                If acLyrTbl.Has(layername) Then
                    If cmdecho Then ed.WriteMessage(vbLf & "Layer ""{0}"" already exists.", layername)
                    newLayerId = acLyrTbl(layername)
                Else
                    Dim acLyrTblRec As LayerTableRecord = New LayerTableRecord()
                    ' Assign the layer the ACI color and a name
                    acLyrTblRec.Name = layername
                    If colorIndex <> 0 Then acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, colorIndex)
                    acLyrTblRec.IsPlottable = isplottable
                    ' This lookup may load the linetype from acad.lin. When it is still missing,
                    ' the new layer keeps its default linetype.
                    Dim lineId As ObjectId = Search(db, line, TBType.LineType)
                    Princ("id=" & lineId.OldIdPtr.ToString, "")
                    If lineId <> ObjectId.Null Then
                        acLyrTblRec.LinetypeObjectId = lineId
                    End If
                    ' Upgrade the Layer table for write
                    acLyrTbl.UpgradeOpen()
                    ' Append this new layer to the Layer table
                    newLayerId = acLyrTbl.Add(acLyrTblRec)
                    acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
                    If cmdecho Then ed.WriteMessage(vbLf & "Layer ""{0}"" added.", layername)
                End If
            Catch
                If cmdecho Then ed.WriteMessage(vbLf & "Invalid layer name.")
                ' Returning inside the Using disposes the transaction without Commit, so nothing
                ' is added.
                Return ObjectId.Null
            End Try
            ' Save the changes and dispose of the transaction
            acTrans.Commit()
            Return newLayerId
        End Using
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
    ''' <summary>
    ''' An existing style is returned unchanged, and the font argument is ignored then. Only the
    ''' font file name is set, and other style values keep their defaults.
    ''' </summary>
    Public Function AddTextStyle(textstylename As String, Optional font As String = "Arial.ttf", Optional cmdecho As Boolean = False) As ObjectId
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim trans As Transaction = db.TransactionManager.StartTransaction()
        ' Open the TextStyle table for read
        Using trans

            Dim txtTbl As TextStyleTable =
            DirectCast(trans.GetObject(db.TextStyleTableId,
            OpenMode.ForRead), TextStyleTable)
            Try
                SymbolUtilityServices.ValidateSymbolName(
                        textstylename, False)
                ' Verify the name is not already used
                If (txtTbl.Has(textstylename)) Then
                    If cmdecho Then ed.WriteMessage(vbLf & "Textsyle ""{0}"" already exists.", textstylename)
                    Return txtTbl(textstylename)
                End If
            Catch
                If cmdecho Then ed.WriteMessage(vbLf & "Invalid layer name.")
                Return ObjectId.Null
            End Try
            ' Create a new TextStyle table record
            Dim txtTblRec As New TextStyleTableRecord()
            ' Assign the file name and a name
            txtTblRec.Name = textstylename
            txtTblRec.FileName = font
            ' Upgrade the TextStyle table for write
            txtTbl.UpgradeOpen()
            ' Append this new TextStyle to the TextStyle table
            Dim txtId As ObjectId = txtTbl.Add(txtTblRec)
            trans.AddNewlyCreatedDBObject(txtTblRec, True)
            ' Save the changes and dispose of the transaction
            If cmdecho Then ed.WriteMessage(vbLf & "Textsyle ""{0}"" added.", textstylename)
            trans.Commit()
            Return txtId
        End Using
    End Function
End Module
End Namespace
