' Imports embedded drawing content into the working database, looks up and creates symbol-table
' entries, and builds block references from blocks that are already defined or cloned in from
' external DWG files. External drawings are read into side databases created with Database(False,
' True), usually through TryReadFile, which reads a temporary copy when a direct read throws.
' Callers delete that copy after closing and disposing the side database. Block definitions come
' across with WblockCloneObjects, and the IdMapping turns side-database ids into ids in the target
' database. LockedLayers, UnLockLayers and LockLayers are meant to be used in that order: capture
' the lock state, clear it, then restore it.
Imports System.Drawing
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Module Tbls
	''' <summary>
	''' Writes the ThuVien resource bytes to a GUID-named temp .dwg and merges its layers, dimension
	''' styles and blocks into the working database through InitialDWG with all options on. The
	''' Finally deletes the temp file even when the merge throws. Any exception, including a failed
	''' write, is reported on the active editor and does not propagate.
	''' </summary>
	Public Sub InitContents()
		Try
			Dim fdwg = GetTempFileName() & ".dwg"
			IO.File.WriteAllBytes(fdwg, My.Resources.ThuVien)
			Try
				InitialDWG(fdwg)
			Finally
				IO.File.Delete(fdwg)
			End Try
		Catch ex As System.Exception
			Dim dc = DocumentManager.MdiActiveDocument
			Dim ed = dc.Editor
			ed.WriteMessage(vbLf & "Error: " & ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Chooses which symbol table Search looks in; a value outside these members matches no branch
	''' there and leaves the result Null.
	''' </summary>
	Public Enum TBType As Integer
		Block = 0
		TextStyle = 1
		DimStyle = 2
		Layer = 3
		LineType = 4
	End Enum
	''' <summary>
	''' Points a DBText at the text style named def. The style is looked up in the entity's own
	''' database, or in the working database when the entity has not been added to one yet. Other
	''' entity types, and a style name that is not in the table, leave the entity unchanged.
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Sub SetTextStyle(e As Autodesk.AutoCAD.DatabaseServices.Entity, Optional def As String = "Standard")
		Dim db As Database = e.Database
		If db Is Nothing Then db = HostApplicationServices.WorkingDatabase
		Dim idts As ObjectId = Search(db, def, TBType.TextStyle)
		Dim idt = TryCast(e, DBText)
		If idt IsNot Nothing AndAlso idts <> ObjectId.Null Then
			idt.TextStyleId = idts
		End If
	End Sub
	''' <summary>
	''' Returns the id of block blockName in the active document, defining it from the whole of
	''' fileName when absent. The document lock allows the database to be modified from outside a
	''' command. If reading or inserting throws an AutoCAD exception, an alert is shown and Null is
	''' returned, while the transaction is still committed.
	''' </summary>
	Public Function InsertDWGAsBlock(fileName As String, blockName As String) As Autodesk.AutoCAD.DatabaseServices.ObjectId
		Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
		Dim db As Database = doc.Database
		Dim ed As Editor = doc.Editor
		Dim idret As ObjectId = ObjectId.Null
		Using docloc As Autodesk.AutoCAD.ApplicationServices.DocumentLock = doc.LockDocument()
			Using Tran As Transaction = db.TransactionManager.StartTransaction
				Dim bt As BlockTable = CType(Tran.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
				' An existing definition of that name wins, and the file is not read.
				If bt.Has(blockName) Then
					idret = bt.Item(blockName)
				Else
					' A side database with no default objects and no document; it is disposed at
					' End Using, after Insert has copied its content.
					Using localDb As New Database(False, True)
						Try
							' Đọc file DWG bên ngoài
							localDb.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, True, "")

							' Nhập block (nhân bản vào blockTable của DB hiện tại)
							idret = db.Insert(blockName, localDb, False)
							ed.WriteMessage(vbLf & "SUCCESS: " & blockName)
						Catch ex As Autodesk.AutoCAD.Runtime.Exception
							ShowAlertDialog(ex.Message)
						End Try
					End Using
				End If
				Tran.Commit()
			End Using
		End Using
		Return idret
	End Function
	''' <summary>
	''' Returns the linetype name of the entity's layer, read in a transaction on the working
	''' database. Any failure, such as the layer not being in that database, yields "Continuous".
	''' </summary>
	Public Function LayerLineType(e As Autodesk.AutoCAD.DatabaseServices.Entity) As String
		Dim ret = "Continuous"
		Try
			Using tr As Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
				Dim ltr = TryCast(tr.GetObject(e.LayerId, OpenMode.ForRead), LayerTableRecord)
				Dim id = ltr.LinetypeObjectId
				Dim ln = TryCast(tr.GetObject(id, OpenMode.ForRead), LinetypeTableRecord)
				ret = ln.Name
				tr.Commit()
			End Using
		Catch
		End Try
		Return ret
	End Function
	''' <summary>
	''' Returns the ACI color index of the entity's layer, or 7 when the lookup throws.
	''' </summary>
	Public Function LayerColorIndex(e As Autodesk.AutoCAD.DatabaseServices.Entity) As Integer
		Dim ret = 7
		Try
			Using tr As Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
				Dim ltr = TryCast(tr.GetObject(e.LayerId, OpenMode.ForRead), LayerTableRecord)
				ret = ltr.Color.ColorIndex
				tr.Commit()
			End Using
		Catch
		End Try
		Return ret
	End Function
	''' <summary>
	''' Moves the entity with this id onto the layer named by Regs.Get(kpath, kname, "0"), first
	''' creating that layer through AddLayer when createnew is set. The entity is opened with
	''' forceOpenOnLockedLayer True, so it is reassigned even on a locked layer. A non-Entity id, or
	''' a layer name missing from the table, makes the assignment throw; the exception is swallowed
	''' and the entity keeps its layer.
	''' </summary>
	Public Sub SetLayer(id As ObjectId, kpath As String, kname As String, Optional createnew As Boolean = True)
		Dim newstr As String = Regs.Get(kpath, kname, "0")
		Using tr As Transaction = id.Database.TransactionManager.StartTransaction
			' AddLayer nests its own transaction inside tr and returns the existing id when the
			' layer is already there.
			If createnew Then AddLayer(id.Database, newstr, True, 0, "CONTINUOUS", False)
			Try
				Dim e = TryCast(tr.GetObject(id, OpenMode.ForWrite, False, True), Autodesk.AutoCAD.DatabaseServices.Entity)
				e.Layer = newstr
			Catch
			End Try
			tr.Commit()
		End Using
	End Sub
	Public Sub SetLayer(ent As Autodesk.AutoCAD.DatabaseServices.Entity, kpath As String, kname As String, def As String, Optional createnew As Boolean = True)
		' With createnew, the name goes through the extension overload, which creates a missing
		' layer. Otherwise only an existing layer of the working database is applied, and a
		' missing one leaves ent untouched.
		Dim newstr As String = Regs.Get(kpath, kname, def)
		If createnew Then
			SetLayer(ent, newstr)
		Else
			Dim idlayer = Search(HostApplicationServices.WorkingDatabase, newstr, TBType.Layer)
			If ent IsNot Nothing AndAlso idlayer <> ObjectId.Null Then ent.LayerId = idlayer
		End If
	End Sub
	''' <summary>
	''' Puts ent on layer la of the working database, creating the layer (plottable, color 0,
	''' CONTINUOUS) when missing. AddLayer returns Null for an invalid name, so the entity keeps its
	''' layer in that case. Setting LayerId throws if ent is not open for write; the error is
	''' printed rather than raised.
	''' </summary>
	<System.Runtime.CompilerServices.Extension> Public Sub SetLayer(ent As Autodesk.AutoCAD.DatabaseServices.Entity, la As String)
		Dim idlayer = AddLayer(HostApplicationServices.WorkingDatabase, la, True, 0, "CONTINUOUS", False)
		Try
			If ent IsNot Nothing AndAlso idlayer <> ObjectId.Null Then ent.LayerId = idlayer
		Catch ex As System.Exception
			EDs.Princ("SetLayer Error: " & ex.Message, "")
		End Try
	End Sub
	''' <summary>
	''' Collects the id of every locked layer in the working database, for a later
	''' UnLockLayers/LockLayers pair.
	''' </summary>
	Public Function LockedLayers() As ObjectIdCollection
		Dim ret As New ObjectIdCollection
		Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
			Dim lt = TryCast(tr.GetObject(HostApplicationServices.WorkingDatabase.LayerTableId, OpenMode.ForRead), LayerTable)
			For Each id As ObjectId In lt
				Dim ltr = TryCast(tr.GetObject(id, OpenMode.ForRead), LayerTableRecord)
				If ltr.IsLocked Then
					ret.Add(id)
				End If
			Next
			tr.Commit()
		End Using
		Return ret
	End Function
	''' <summary>
	''' Unlocks each listed layer, opening it with openErased and forceOpenOnLockedLayer set. A
	''' failure on one id skips that id and does not stop the rest. An empty collection returns
	''' before any transaction starts.
	''' </summary>
	Public Sub UnLockLayers(lockedlayers As ObjectIdCollection)
		If lockedlayers.Count = 0 Then Exit Sub
		Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
			For Each id As ObjectId In lockedlayers
				Try
					Dim ltr = TryCast(tr.GetObject(id, OpenMode.ForWrite, True, True), LayerTableRecord)
					ltr.IsLocked = False
				Catch
				End Try
			Next
			tr.Commit()
		End Using
	End Sub
	''' <summary>
	''' Relocks the listed layers. Failures are not caught here, so an exception leaves the Using
	''' without Commit, and every lock made in this call is rolled back.
	''' </summary>
	Public Sub LockLayers(lockedlayers As ObjectIdCollection)
		If lockedlayers.Count = 0 Then Exit Sub
		Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
			For Each id As ObjectId In lockedlayers
				Dim ltr = TryCast(tr.GetObject(id, OpenMode.ForWrite), LayerTableRecord)
				ltr.IsLocked = True
			Next
			tr.Commit()
		End Using
	End Sub
	''' <summary>
	''' Reads dwgpath into db. When the direct read throws, the file is copied to a GUID-named temp
	''' path, that copy is read instead, and its path is returned; otherwise ret keeps its initial
	''' value. If the copy or the second read fails, the exception propagates to the caller.
	''' </summary>
	Public Function TryReadFile(db As Database, dwgpath As String) As String
		Dim ret As String = ""
		Try
			db.ReadDwgFile(dwgpath, FileShare.Read, True, "")
		Catch ex As System.Exception
			EDs.Princ("TryReadFile: " & ex.Message, "")
			Dim tempfiledwg = GetTempFileName()
			IO.File.Copy(dwgpath, tempfiledwg, True)
			db.ReadDwgFile(tempfiledwg, FileShare.Read, True, "")
			ret = tempfiledwg
		End Try
		Return ret
	End Function
	Public Function GetTempFileName() As String
		' Builds a path in the user's temp folder named by a new GUID with no extension; the file
		' itself is not created.
		Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString)
	End Function
	''' <summary>
	''' Returns the sorted names of the named block definitions in an external DWG, skipping layout
	''' blocks (model and paper spaces) and anonymous blocks. A file that does not exist gives an
	''' empty list.
	''' </summary>
	Public Function GetAllBlock(filepath As String) As List(Of String)
		Dim ret As New List(Of String)
		If Not File.Exists(filepath) Then Return ret
		Dim localDb As New Database(False, True)
		Dim templatefiledwg = TryReadFile(localDb, filepath)
		Dim btr As BlockTableRecord = Nothing
		Using tz As Transaction = localDb.TransactionManager.StartTransaction
			Dim bt As BlockTable = TryCast(tz.GetObject(localDb.BlockTableId, OpenMode.ForRead), BlockTable)
			Dim tokeep As New ObjectIdCollection()
			For Each btrId As ObjectId In bt
				' The type test guards the assignment below, because btr is typed as
				' BlockTableRecord.
				If (TypeOf (tz.GetObject(btrId, OpenMode.ForRead)) Is BlockTableRecord) Then
					btr = tz.GetObject(btrId, OpenMode.ForRead)
					If Not btr.IsLayout AndAlso Not btr.IsAnonymous Then
						ret.Add(btr.Name)
					End If
				End If
			Next
			' The default string sort is culture-aware, so "b", "A", "C" come out as "A", "b",
			' "C".
			ret.Sort()
			tz.Commit()
		End Using
		' CloseInput finishes reading and releases the source file before the temp copy is
		' deleted.
		localDb.CloseInput(True)
		localDb.Dispose()
		If File.Exists(templatefiledwg) Then File.Delete(templatefiledwg)
		Return ret
	End Function
	Public Function GetAllBlock(filepath As String, filter As String) As List(Of String)
		' Keeps only names equal to filter, ignoring case. With blocks "DOOR" and "DOOR2", the
		' filter "door" yields just "DOOR".
		Return GetAllBlock(filepath).Where(Function(x) x.ToUpper = filter.ToUpper).ToList
	End Function
	''' <summary>
	''' Lists the blocks of the drawing whose path Regs.Get returns for keypath/kname (defaultpath
	''' as fallback), keeping names that contain filter, ignoring case. The filter "win" keeps both
	''' "WINDOW_1" and "Bay_Window". An empty filter keeps every name.
	''' </summary>
	Public Function GetAllBlock(keypath As String, kname As String, defaultpath As String, Optional filter As String = "") As List(Of String)
		Dim ret As New List(Of String)
		Dim dwg = Regs.Get(keypath, kname, defaultpath)
		If Not File.Exists(dwg) Then Return ret
		Dim localDb As New Database(False, True)
		Dim templatefiledwg = TryReadFile(localDb, dwg)
		Using tz As Transaction = localDb.TransactionManager.StartTransaction
			Dim bt As BlockTable = TryCast(tz.GetObject(localDb.BlockTableId, OpenMode.ForRead), BlockTable)
			Dim tokeep As New ObjectIdCollection()
			For Each btrId As ObjectId In bt
				Dim btr = TryCast(tz.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
				If (Not btr.IsLayout AndAlso Not btr.IsAnonymous) AndAlso
						(If(filter <> "", btr.Name.ToUpper.Contains(filter.ToUpper), True)) Then ret.Add(btr.Name)
			Next
			ret.Sort()
			tz.Commit()
		End Using
		localDb.CloseInput(True)
		localDb.Dispose()
		If File.Exists(templatefiledwg) Then File.Delete(templatefiledwg)
		Return ret
	End Function
	Public Function InitialBlockFromFile(blockName As String, filepath As String) As Autodesk.AutoCAD.DatabaseServices.BlockReference
		' InitialBlockId finds the block in the working database or imports it from filepath. The
		' new reference sits at the origin with default scale and rotation, has no attributes, and
		' belongs to no space.
		Dim blkid = InitialBlockId(blockName, filepath, Nothing)
		If blkid = ObjectId.Null Then Return Nothing
		Return New BlockReference(Point3d.Origin, blkid)
	End Function
	''' <summary>
	''' Tries the paths in order until one gives a reference. For paths a, b, c with the block only
	''' in b, a returns Nothing, b succeeds, and c is never read. Each attempt replaces atrs, so
	''' atrs holds only the attributes of the successful call. An empty list returns Nothing.
	''' </summary>
	Public Function InitialBlockFromFiles(blockName As String, p As Point3d, ByRef atrs As List(Of AttributeReference), filepaths As List(Of String), angle As Double, scale As Double) As Autodesk.AutoCAD.DatabaseServices.BlockReference
		If filepaths.Count = 0 Then Return Nothing
		Dim i = 0
		Dim blk = InitialBlockFromFile(blockName, atrs, filepaths(i), p, angle, scale)
		' The bound Count - 1 stops the loop after the last index has been tried.
		While blk Is Nothing AndAlso i < filepaths.Count - 1
			i += 1
			blk = InitialBlockFromFile(blockName, atrs, filepaths(i), p, angle, scale)
		End While
		Return blk
	End Function
	''' <summary>
	''' Return null if Not found block
	''' </summary>
	''' <param name="blockName"></param>
	''' <param name="filepath"></param>
	''' <param name="p"></param>
	''' <param name="angle"></param>
	''' <param name="scale"></param>
	''' <returns></returns>
	Public Function InitialBlockFromFile(blockName As String, filepath As String, p As Point3d, Optional angle As Double = 0, Optional scale As Double = 1) As Autodesk.AutoCAD.DatabaseServices.BlockReference
		' The attribute references are built and then dropped; use the ByRef overload to get them.
		Dim atr As New List(Of AttributeReference)
		Return InitialBlockFromFile(blockName, atr, filepath, p, angle, scale)
	End Function
	''' <summary>
	''' Return null if Not found block
	''' </summary>
	''' <param name="blockName"></param>
	''' <param name="filepath"></param>
	''' <param name="p"></param>
	''' <param name="angle"></param>
	''' <param name="scale"></param>
	''' <returns></returns>
	Public Function InitialBlockFromFile(blockName As String, ByRef atrs As List(Of AttributeReference), filepath As String, p As Point3d, Optional angle As Double = 0, Optional scale As Double = 1) As Autodesk.AutoCAD.DatabaseServices.BlockReference
		' The block is taken from the working database when defined and not erased, and otherwise
		' cloned from filepath. The returned reference and its AttributeReferences are new objects
		' that are not in any database; the caller must append the reference to a space and the
		' attributes to the reference.
		atrs = New List(Of AttributeReference)
		Dim curDb As Database = HostApplicationServices.WorkingDatabase
		Dim blockref As BlockReference = Nothing
		Using tr As Transaction = curDb.TransactionManager.StartTransaction
			' ObjectId.GetObject works here because tr is the top transaction of curDb.
			Dim Bt As BlockTable = curDb.BlockTableId.GetObject(OpenMode.ForRead)
			Dim idblock = ObjectId.Null
			' The table can still list an erased record under its name, so an erased definition is
			' imported again.
			If Bt.Has(blockName) AndAlso Not Bt(blockName).IsErased Then
				idblock = Bt(blockName)
			Else
				' Returning inside the Using disposes tr without Commit; nothing has been changed
				' by then.
				If Not File.Exists(filepath) Then Return blockref
				Dim localDb As Database = New Database(False, True)
				Dim templatefiledwg = TryReadFile(localDb, filepath)
				Using tz As Transaction = localDb.TransactionManager.StartTransaction
					Dim btz As BlockTable = TryCast(tz.GetObject(localDb.BlockTableId, OpenMode.ForRead), BlockTable)
					Dim tokeep As New ObjectIdCollection()
					If btz.Has(blockName) Then
						'Không tìm thấy Blockrecord,
						idblock = btz(blockName)
						tokeep.Add(idblock)
						Dim idmap = New IdMapping()
						' Replace overwrites a same-named record in the target, whereas
						' InitialBlockId clones with Ignore.
						localDb.WblockCloneObjects(tokeep, curDb.BlockTableId, idmap, DuplicateRecordCloning.Replace, False)
						' The mapping turns the side-database id into the id of the cloned record
						' in curDb; the side database is disposed just below.
						idblock = idmap(idblock).Value
					End If
				End Using
				localDb.CloseInput(True)
				localDb.Dispose()
				If File.Exists(templatefiledwg) Then File.Delete(templatefiledwg)
			End If
			If idblock <> ObjectId.Null Then
				blockref = New BlockReference(p, idblock)
				' Applies a uniform scale, so scale 2 gives factors (2, 2, 2); angle is in
				' radians.
				blockref.ScaleFactors = New Scale3d(scale)
				blockref.Rotation = angle
				Dim btr As BlockTableRecord = TryCast(idblock.GetObject(OpenMode.ForRead), BlockTableRecord)
				If btr IsNot Nothing Then
					For Each id As ObjectId In btr
						Dim dbObj As DBObject = id.GetObject(OpenMode.ForRead)
						Dim attrDef As AttributeDefinition = TryCast(dbObj, AttributeDefinition)
						If attrDef IsNot Nothing AndAlso Not attrDef.Constant Then
							Dim attrRef As New AttributeReference()
							' The reference's BlockTransform places each attribute by the
							' insertion point, rotation and scale. Constant definitions are
							' skipped because they are shown from the definition itself.
							attrRef.SetAttributeFromBlock(attrDef, blockref.BlockTransform)
							atrs.Add(attrRef)
						End If
					Next
				End If
			End If
			tr.Commit()
		End Using
		Return blockref
	End Function

	''' <summary>
	''' Merges into the working database the layers and dimension styles whose names it lacks, and
	''' the missing named non-layout blocks, all taken from dwgpath. A file that does not exist
	''' returns silently.
	''' </summary>
	Public Sub InitialDWG(dwgpath As String, Optional dimstyle As Boolean = True, Optional layer As Boolean = True, Optional block As Boolean = True)
		'file dwg khởi tạo kèm theo các lớp cần thiết trước:
		Dim filepath = dwgpath
		If Not File.Exists(filepath) Then Exit Sub
		Dim curDb As Database = HostApplicationServices.WorkingDatabase
		Using tr As Transaction = curDb.TransactionManager.StartTransaction
			Using localDb As Database = New Database(False, True)
			' The file is read directly, not through TryReadFile, so an unreadable file throws out
			' of this method.
			localDb.ReadDwgFile(dwgpath, FileShare.Read, True, "")
			Using tz As Transaction = localDb.TransactionManager.StartTransaction
				If layer Then
					' Each section has its own Try, so a failure in one section shows a message
					' box and the later sections still run. The first two sections catch only
					' AutoCAD runtime exceptions.
					Try
						Dim closedlt = TryCast(tr.GetObject(curDb.LayerTableId, OpenMode.ForRead), LayerTable)
						Dim keeplayer = New ObjectIdCollection()
						Dim openedlt = TryCast(tz.GetObject(localDb.LayerTableId, OpenMode.ForRead), LayerTable)
						For Each lId In openedlt
							Dim lr = TryCast(tz.GetObject(lId, OpenMode.ForRead, False), LayerTableRecord)
							' Only names missing from the current database are queued, so existing
							' layers are never chosen for Replace.
							If Not closedlt.Has(lr.Name) Then
								keeplayer.Add(lId)
								EDs.Princ("Layer is copied: " & lr.Name, "")
							Else
								EDs.Princ("Layer is exists: " & lr.Name, "")
							End If
							lr.Dispose()
						Next
						Dim idMap = New IdMapping()
						localDb.WblockCloneObjects(keeplayer, curDb.LayerTableId, idMap, DuplicateRecordCloning.Replace, False)

					Catch ex As Autodesk.AutoCAD.Runtime.Exception
						System.Windows.Forms.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
					End Try
				End If
				If dimstyle Then
					Try
						Dim closeds = TryCast(tr.GetObject(curDb.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
						Dim keeplayer = New ObjectIdCollection()
						Dim oppends = TryCast(tz.GetObject(localDb.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
						For Each lId In oppends
							Dim lr = TryCast(tz.GetObject(lId, OpenMode.ForRead, False), DimStyleTableRecord)
							' Unlike the layer section, only the copied styles are reported here.
							If Not closeds.Has(lr.Name) Then
								keeplayer.Add(lId)
								EDs.Princ("DimStyle is copied: " & lr.Name, "")
							End If
							lr.Dispose()
						Next
						Dim idMap = New IdMapping()
						localDb.WblockCloneObjects(keeplayer, curDb.DimStyleTableId, idMap, DuplicateRecordCloning.Replace, False)
					Catch ex As Autodesk.AutoCAD.Runtime.Exception
						System.Windows.Forms.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
					End Try
				End If
				If block Then
					Try
						Dim closedb = TryCast(tr.GetObject(curDb.BlockTableId, OpenMode.ForRead), BlockTable)
						Dim keeplayer = New ObjectIdCollection()
						Dim oppends = TryCast(tz.GetObject(localDb.BlockTableId, OpenMode.ForRead), BlockTable)
						For Each lId In oppends
							Dim lr = TryCast(tz.GetObject(lId, OpenMode.ForRead, False), BlockTableRecord)
							' Anonymous and layout records are excluded, so the target's own model
							' and paper spaces are not touched.
							If Not closedb.Has(lr.Name) AndAlso Not lr.IsAnonymous AndAlso Not lr.IsLayout Then
								keeplayer.Add(lId)
							End If
						Next
						Dim idMap = New IdMapping()
						' Ignore keeps any record that already exists in the target.
						localDb.WblockCloneObjects(keeplayer, curDb.BlockTableId, idMap, DuplicateRecordCloning.Ignore, False)
					Catch ex As System.Exception
						System.Windows.Forms.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
					End Try
				End If
				tz.Commit()
			End Using
			localDb.CloseInput(True)
			End Using
			tr.Commit()
		End Using
	End Sub
	''' <summary>
	''' Returns the id of blockName in indb (or the working database when indb is Nothing), cloning
	''' it from dwgpath when missing or erased. The result is Null when neither source has the block
	''' or the file does not exist.
	''' </summary>
	Public Function InitialBlockId(blockName As String, dwgpath As String, Optional indb As Database = Nothing) As Autodesk.AutoCAD.DatabaseServices.ObjectId
		Dim curDb As Database = If(indb Is Nothing, HostApplicationServices.WorkingDatabase, indb)
		Dim blockId = ObjectId.Null
		Using tr As Transaction = curDb.TransactionManager.StartTransaction()
			Dim blockTable As BlockTable = curDb.BlockTableId.GetObject(OpenMode.ForRead)
			If blockTable.Has(blockName) AndAlso Not blockTable(blockName).IsErased Then
				blockId = blockTable(blockName)
			Else
				EDs.Princ("Not Found block ind database: " & blockName & ". Try to find in dwgpath", "")
				Dim gieom2d = dwgpath
				' Returning inside the Using disposes tr without Commit; no change has been made
				' yet.
				If Not File.Exists(gieom2d) Then Return blockId
				Dim localDb As Database = New Database(False, True)
				Dim templatefiledwg = TryReadFile(localDb, gieom2d)

				Using tz As Transaction = localDb.TransactionManager.StartTransaction
					Dim btz As BlockTable = TryCast(tz.GetObject(localDb.BlockTableId, OpenMode.ForRead), BlockTable)
					Dim tokeep As New ObjectIdCollection()
					If btz.Has(blockName) Then
						'Không tìm thấy Blockrecord,
						blockId = btz(blockName)
						tokeep.Add(blockId)
						Dim idmap = New IdMapping()
						localDb.WblockCloneObjects(tokeep, curDb.BlockTableId, idmap, DuplicateRecordCloning.Ignore, False)
						' Converts the side-database id to the id of the cloned record in curDb.
						blockId = idmap(blockId).Value
						EDs.Princ("Found block ind dwgpath: " & blockName, "")
					End If
					tz.Commit()
				End Using

				localDb.CloseInput(True)
				localDb.Dispose()
				If File.Exists(templatefiledwg) Then File.Delete(templatefiledwg)
			End If
			tr.Commit()
		End Using
		Return blockId
	End Function
	''' <summary>
	''' retun null id Not found any block in database
	''' </summary>
	''' <param name="blockName">must be existed in db</param>
	''' <param name="p">base point</param>
	''' <param name="angle">rotation</param>
	''' <param name="scale">scale</param>
	''' <returns></returns>
	Public Function InitialBlockDBS(blockName As String, p As Point3d, angle As Double, scale As Scale3d) As DBObjectCollection
		' Explodes a temporary reference to an existing block at p, angle and scale into loose
		' entities, and adds an AttributeReference for each non-constant attribute definition.
		' None of these objects are in the database. The method never reads a file, so a missing
		' or erased block yields an empty collection.
		Dim dbs As New DBObjectCollection
		Dim curDb As Database = HostApplicationServices.WorkingDatabase
		Dim blockref As BlockReference = Nothing
		Using tr As Transaction = curDb.TransactionManager.StartTransaction
			Dim Bt As BlockTable = curDb.BlockTableId.GetObject(OpenMode.ForRead)
			Dim idblock = ObjectId.Null
			If Bt.Has(blockName) AndAlso Not Bt(blockName).IsErased Then
				idblock = Bt(blockName)
				blockref = New BlockReference(p, idblock)
				blockref.ScaleFactors = scale
				blockref.Rotation = angle
				blockref.Explode(dbs)
				Dim btr As BlockTableRecord = TryCast(idblock.GetObject(OpenMode.ForRead), BlockTableRecord)
				If btr IsNot Nothing Then
					For Each id As ObjectId In btr
						Dim dbObj As DBObject = id.GetObject(OpenMode.ForRead)
						Dim attrDef As AttributeDefinition = TryCast(dbObj, AttributeDefinition)
						If attrDef IsNot Nothing AndAlso Not attrDef.Constant Then
							Dim attrRef As New AttributeReference()
							attrRef.SetAttributeFromBlock(attrDef, blockref.BlockTransform)
							dbs.Add(attrRef)
						End If
					Next
				End If
				' The temporary reference was never added to the database, so it is disposed here;
				' the exploded entities are separate objects.
				blockref.Dispose()
			End If
			tr.Commit()
		End Using
		Return dbs
	End Function
	''' <summary>
	''' Centers the view on cen's X and Y with the given height; Z is dropped, and the other view
	''' properties keep the ViewTableRecord defaults.
	''' </summary>
	Public Sub ZoomCenter(ed As Editor, cen As Point3d, height As Double)
		Dim oView = New ViewTableRecord()
		oView.CenterPoint = New _
			Point2d(cen.X, cen.Y)
		oView.Height = height
		ed.SetCurrentView(oView)
	End Sub
	''' <summary>
	''' Looks up entryname in the table chosen by tp and returns Null when it is absent, with two
	''' exceptions. A missing dimension style falls back to the database's current one. A missing
	''' linetype is loaded from acad.lin and looked up again.
	''' </summary>
	Public Function Search(ByVal db As Database, ByVal entryname As String, ByVal tp As TBType) As ObjectId
		Dim idfound = ObjectId.Null
		Using tr As Transaction = db.TransactionManager.StartTransaction()
			If tp = TBType.Block Then
				Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
				If bt.Has(entryname) Then
					idfound = bt(entryname)
				End If
			ElseIf tp = TBType.TextStyle Then
				Dim tt As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
				If tt.Has(entryname) Then
					idfound = tt(entryname)
				End If
			ElseIf tp = TBType.DimStyle Then
				Dim dt As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
				If dt.Has(entryname) Then
					idfound = dt(entryname)
				Else
					idfound = db.Dimstyle
				End If
			ElseIf tp = TBType.Layer Then
				Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
				If lt.Has(entryname) Then
					idfound = lt(entryname)
				End If
			ElseIf tp = TBType.LineType Then
				Dim lt As LinetypeTable = tr.GetObject(db.LinetypeTableId, OpenMode.ForRead)
				If lt.Has(entryname) Then
					idfound = lt(entryname)
				Else
					Try
						db.LoadLineTypeFile(entryname, "acad.lin")
						If lt.Has(entryname) Then
							idfound = lt(entryname)
						End If
					Catch
					End Try
				End If
			End If
			tr.Commit()
		End Using
		Return idfound
	End Function
	''' <summary>
	''' Adds appname to the RegApp table of db, or of the working database when db is Nothing, if it
	''' is not already there; xdata can only be attached under a registered application name.
	''' </summary>
	Public Sub AddRegApp(ByVal appname As String, Optional db As Database = Nothing)
		Using tr As Transaction = (If(db, HostApplicationServices.WorkingDatabase)).TransactionManager.StartTransaction()
			Dim regTable As RegAppTable = tr.GetObject((If(db, HostApplicationServices.WorkingDatabase)).RegAppTableId, OpenMode.ForRead, False)
			If regTable.Has(appname) = False Then
				' The table is upgraded to write only when a record actually has to be added.
				regTable.UpgradeOpen()
				Dim regRecord As New RegAppTableRecord()
				regRecord.Name = appname
				regTable.Add(regRecord)
				tr.AddNewlyCreatedDBObject(regRecord, True)
			End If
			tr.Commit()
		End Using
	End Sub
	''' <summary>
	''' Returns True when BlockName is absent, when it was unreferenced and got erased, or when the
	''' user accepted a rename; otherwise False.
	''' </summary>
	Public Function PurgeBlock(ByVal BlockName As String, Optional ByVal RenameIfUnSuccess As Boolean = False, Optional eng As Boolean = True) As Boolean
		Dim res = False
		Dim doc = DocumentManager.MdiActiveDocument
		Dim db = doc.Database
		Using tr As Transaction = db.TransactionManager.StartTransaction
			Dim bt = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)
			If CType(bt, BlockTable).Has(BlockName) Then
				Dim ids As New ObjectIdCollection
				ids.Add(CType(bt, BlockTable).Item(BlockName))
				' Purge removes from ids every id that is still referenced, so an id left in the
				' collection is unused and safe to erase.
				db.Purge(ids)
				If ids.Count > 0 Then
					For Each IDX As ObjectId In ids
						Dim blkname As DBObject = tr.GetObject(IDX, OpenMode.ForWrite)
						blkname.Erase()
					Next
					res = True
				ElseIf RenameIfUnSuccess Then
					' GetRandomFileName returns an 8.3-style name; with the dot removed it adds 11
					' characters, for example "DOOR" becomes "DOOR_x3k9p2qz7w1".
					Dim newblkname = BlockName & "_" & System.IO.Path.GetRandomFileName().Replace(".", "")
					' eng selects English or Vietnamese text; Cancel leaves the block and res
					' unchanged.
					If System.Windows.Forms.MessageBox.Show(If(eng, "Do you want to rename Block """ & BlockName & """ to """ & newblkname & """?", "Bạn có muốn đổi tên Block """ & BlockName & """ thành """ & newblkname & """?"), If(eng, "Can not purge that item - Tbls", "Không thể dọn dẹp được Block - Tbls"), System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.OK Then
						Dim blkname As BlockTableRecord = tr.GetObject(bt(BlockName), OpenMode.ForWrite)
						blkname.Name = newblkname
						EDs.WriteLine("Block """ & BlockName & If(eng, """ was renamed to """, """ đã được đổi thành """) & newblkname & """", "")
						res = True
					End If
				End If
			Else
				res = True
			End If
			tr.Commit()
		End Using
		Return res
	End Function
	''' <summary>
	''' Returns the id of layername, creating it when absent with ACI colorIndex, the plottable
	''' flag, and the linetype named line. ACI 0, the default here and in the SetLayer callers, is
	''' the ByBlock index. If line cannot be found or loaded, the record keeps its default linetype.
	''' cmdecho prints progress on the active editor.
	''' </summary>
	Public Function AddLayer(ByVal db As Database, ByVal layername As String, Optional ByVal isplottable As Boolean = True, Optional ByVal colorIndex As Short = 0, Optional ByVal line As String = "CONTINUOUS", Optional ByVal cmdecho As Boolean = False) As ObjectId
		Dim ed As Editor = DocumentManager.MdiActiveDocument.Editor
		Dim idlayer = ObjectId.Null
		Using tr As Transaction = db.TransactionManager.StartTransaction()
			Dim lt As LayerTable = CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
			Try
				' Throws for an invalid symbol name, and the Catch turns that into Null; False
				' means a vertical bar is not allowed.
				SymbolUtilityServices.ValidateSymbolName(layername, False)
				If lt.Has(layername) Then
					If cmdecho Then ed.WriteMessage(vbLf & "Layer ""{0}"" already exists.", layername)
					idlayer = lt(layername)
				Else
					Dim ltr As New LayerTableRecord()
					ltr.Name = layername
					ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, colorIndex)
					ltr.IsPlottable = isplottable
					' Search may load the linetype from acad.lin in its own nested transaction.
					Dim idline = Search(db, line, TBType.LineType)
					EDs.Princ("id=" & idline.Handle.ToString, "")
					If idline <> ObjectId.Null Then ltr.LinetypeObjectId = idline
					lt.UpgradeOpen()
					idlayer = lt.Add(ltr)
					tr.AddNewlyCreatedDBObject(ltr, True)
					If cmdecho Then ed.WriteMessage(vbLf & "Layer ""{0}"" added.", layername)
				End If
			Catch
				If cmdecho Then ed.WriteMessage(vbLf & "Invalid layer name.")
				' Returning inside the Using disposes tr without Commit, so a half-built layer is
				' not kept.
				Return ObjectId.Null
			End Try
			tr.Commit()
		End Using
		Return idlayer
	End Function
	''' <summary>
	''' Returns the current layer id of the working database; the next two functions do the same for
	''' the current text style and dimension style.
	''' </summary>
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
	''' Returns the id of an existing text style by name, or creates one in the active document's
	''' database with font as its file. An existing style keeps its own font. An invalid name
	''' returns Null.
	''' </summary>
	Public Function AddTextStyle(ByVal textstylename As String, Optional font As String = "Arial.ttf", Optional ByVal cmdecho As Boolean = False) As ObjectId
		Dim doc = DocumentManager.MdiActiveDocument
		Dim db = doc.Database
		Dim ed = doc.Editor
		Dim tr = db.TransactionManager.StartTransaction()
		Using tr
			Dim tt As TextStyleTable = CType(tr.GetObject(db.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
			Try
				SymbolUtilityServices.ValidateSymbolName(textstylename, False)
				If tt.Has(textstylename) Then
					If cmdecho Then ed.WriteMessage(vbLf & "Textsyle ""{0}"" already exists.", textstylename)
					' Leaving through Return skips Commit, which loses nothing because only a read
					' was made.
					Return tt(textstylename)
				End If
			Catch
				If cmdecho Then ed.WriteMessage(vbLf & "Invalid layer name.")
				Return ObjectId.Null
			End Try
			Dim ltr As New TextStyleTableRecord()
			ltr.Name = textstylename
			ltr.FileName = font
			tt.UpgradeOpen()
			Dim id = tt.Add(ltr)
			tr.AddNewlyCreatedDBObject(ltr, True)
			If cmdecho Then ed.WriteMessage(vbLf & "Textsyle ""{0}"" added.", textstylename)
			tr.Commit()
			Return id
		End Using
	End Function

	''' <summary>
	''' Saves blkname's preview bitmap as iconPath\name.bmp, using the caller's transaction and
	''' block table. Block "DOOR" becomes iconPath &amp; "\DOOR.bmp". Returns that path on success.
	''' It returns an empty string when the block is missing, is anonymous, has no preview, or any
	''' step throws.
	''' </summary>
	Public Function ExtractPreviewIcon(blkname As String, iconPath As String, tr As Autodesk.AutoCAD.DatabaseServices.Transaction, bt As Autodesk.AutoCAD.DatabaseServices.BlockTable) As String
		Try
			If bt.Has(blkname) Then
				Dim btr As BlockTableRecord = tr.GetObject(bt(blkname), OpenMode.ForRead)
				If Not btr.IsAnonymous Then
					If Not Directory.Exists(iconPath) Then Directory.CreateDirectory(iconPath)
					' Any '*' in the name becomes '_', because '*' is not valid in a Windows file
					' name.
					Dim filename = iconPath & "\" & btr.Name.Replace("*"c, "_"c) & ".bmp"
					EDs.Princ("fname=" & blkname & " " & filename, "")

					' Deleting first means a block without a preview leaves no stale bitmap
					' behind.
					If File.Exists(filename) Then File.Delete(filename)
					If btr.HasPreviewIcon Then
						Using bmp As Bitmap = btr.PreviewIcon
							bmp.Save(filename)
						End Using
						Return filename
					Else
						EDs.Princ("btr.HasPreviewIcon=false", "")
					End If
				End If
			End If
		Catch ex As System.Exception
			EDs.WriteLine(ex.Message, "")
		End Try
		Return ""
	End Function
	''' <summary>
	''' Exports a block's preview from the drawing whose path Regs.Get returns, appending suffix
	''' before the extension: "DOOR" with "_L" gives DOOR_L.bmp. It returns False only when that
	''' drawing does not exist; otherwise it returns True whether or not a bitmap was written.
	''' </summary>
	Public Function PreviewIconSave(blkname As String, bmppath As String, kpath As String, kname As String, def As String, Optional suffix As String = "") As Boolean
		Dim ret As Boolean = True
		Dim dwgpath As String = Regs.Get(kpath, kname, def)
		If Not File.Exists(dwgpath) Then Return False
		Dim localDb As New Database(False, True)
		Dim filetemp As String = TryReadFile(localDb, dwgpath)
		Using tz As Transaction = localDb.TransactionManager.StartTransaction
			Dim bt As BlockTable = TryCast(tz.GetObject(localDb.BlockTableId, OpenMode.ForRead), BlockTable)
			If bt.Has(blkname) Then
				Dim btr As BlockTableRecord = tz.GetObject(bt(blkname), OpenMode.ForRead)
				If Not btr.IsAnonymous Then
					If Not Directory.Exists(bmppath) Then Directory.CreateDirectory(bmppath)
					Dim filename = bmppath & "\" & btr.Name.Replace("*"c, "_"c) & suffix & ".bmp"
					If File.Exists(filename) Then File.Delete(filename)
					If btr.HasPreviewIcon Then
						Using bmp As Bitmap = btr.PreviewIcon
							bmp.Save(filename)
						End Using
						ret = True
					Else
						EDs.Princ("btr.HasPreviewIcon=false", "")
					End If
				End If
			End If
			tz.Commit()
		End Using
		localDb.Dispose()
		' The temp copy from TryReadFile is removed once the side database is disposed.
		If File.Exists(filetemp) Then File.Delete(filetemp)
		Return ret
	End Function
	''' <summary>
	''' Does the same export for a block in the working database, with the same True result whether
	''' or not a file was written.
	''' </summary>
	Public Function PreviewIconSave(blkname As String, bmppath As String, Optional suffix As String = "") As Boolean
		Dim ret As Boolean = True
		Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
			Dim bt As BlockTable = TryCast(tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead), BlockTable)
			If bt.Has(blkname) Then
				Dim btr As BlockTableRecord = tr.GetObject(bt(blkname), OpenMode.ForRead)
				If Not btr.IsAnonymous Then
					If Not Directory.Exists(bmppath) Then Directory.CreateDirectory(bmppath)
					Dim filename = bmppath & "\" & btr.Name.Replace("*"c, "_"c) & suffix & ".bmp"
					If File.Exists(filename) Then File.Delete(filename)
					If btr.HasPreviewIcon Then
						Using bmp As Bitmap = btr.PreviewIcon
							bmp.Save(filename)
						End Using
						ret = True
					Else
						EDs.Princ("btr.HasPreviewIcon=false", "")
					End If
				End If
			End If
			tr.Commit()
		End Using
		Return ret
	End Function

End Module
