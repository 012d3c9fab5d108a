' Two AutoCAD commands that rewrite drawing entities inside one transaction each. TTT moves
' entities in model space, paper-space layouts and named block definitions onto layer "0". Before
' each move, it copies the old layer's colour onto any ByLayer entity, and every block reference
' it meets starts a recursive walk through its attributes and definition via
' ProcessBlockReference. FLAT sets Z to zero on the insertion points of selected points and block
' references. Changes from either command persist only when its transaction is committed.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class test_Lenh_moi

    <CommandMethod("TTT")>
    Public Sub ConvertAllToLayer0KeepColor()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' Handle objects in ModelSpace
            Dim processObject = Sub(objId As ObjectId)
                                    ' TryCast returns Nothing for non-entity objects, so they are
                                    ' skipped. The last argument forces entities on locked layers
                                    ' to open for write, so they are converted too.
                                    Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), Entity)
                                    If ent IsNot Nothing Then
                                        ' The colour must be copied before the layer changes;
                                        ' afterwards ByLayer would resolve to layer "0". For
                                        ' example, a ByLayer line on a red layer becomes an
                                        ' explicitly red line on "0".
                                        If ent.Color.IsByLayer Then
                                            Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                                            Dim originalLayer As LayerTableRecord = tr.GetObject(lt(ent.Layer), OpenMode.ForRead)
                                            ent.Color = originalLayer.Color
                                        End If
                                        ent.Layer = "0"
                                        ' A definition inserted several times is walked once per
                                        ' insert. Later passes find its entities already on "0"
                                        ' with explicit colours, so they only reassign layer "0".
                                        If TypeOf ent Is BlockReference Then
                                            Dim blockRef As BlockReference = TryCast(ent, BlockReference)
                                            ProcessBlockReference(blockRef, tr, db)
                                        End If
                                    End If
                                End Sub

            Dim modelSpaceBlockTableRecord As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            For Each objId As ObjectId In modelSpaceBlockTableRecord
                processObject(objId)
            Next

            ' Handle objects in Blocks
            For Each btrId As ObjectId In bt
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
                ' Model space is skipped because it was handled above; paper space layouts are
                ' processed here. Other anonymous definitions are reached only through an insert
                ' that refers to them.
                If btr IsNot Nothing AndAlso btrId <> modelSpaceBlockTableRecord.ObjectId AndAlso (btr.IsLayout OrElse Not btr.IsAnonymous) Then
                    btr.UpgradeOpen()

                    For Each objId As ObjectId In btr
                        processObject(objId)
                    Next

                    ' Each object is opened a second time, once as an attribute definition and
                    ' once as a dimension. TryCast yields Nothing for every other type, so only
                    ' those two kinds are touched here.
                    For Each objId As ObjectId In btr
                        Dim attDef As AttributeDefinition = TryCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), AttributeDefinition)
                        If attDef IsNot Nothing Then
                            If attDef.Color.IsByLayer Then
                                Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                                Dim originalLayer As LayerTableRecord = tr.GetObject(lt(attDef.Layer), OpenMode.ForRead)
                                attDef.Color = originalLayer.Color
                            End If
                            attDef.Layer = "0"
                        End If

                        Dim dimObj As Dimension = TryCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), Dimension)
                        If dimObj IsNot Nothing Then
                            If dimObj.Color.IsByLayer Then
                                Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                                Dim originalLayer As LayerTableRecord = tr.GetObject(lt(dimObj.Layer), OpenMode.ForRead)
                                dimObj.Color = originalLayer.Color
                            End If
                            dimObj.Layer = "0"
                        End If
                    Next
                End If
            Next

            ' Disposing the transaction without this commit would discard every colour and layer
            ' change above.
            tr.Commit()
        End Using

        ed.WriteMessage("Đã chuyển tất cả các thực thể, Attribute và Dimension trong Block về Layer '0' và giữ nguyên màu sắc." + vbCrLf)
    End Sub

    ''' <summary>
    ''' Converts the insert's own attribute references, then every entity in the referenced
    ''' definition. Nested inserts are recursed into first and then moved to "0" themselves through
    ''' the non-dimension branch.
    ''' </summary>
    Private Sub ProcessBlockReference(blockRef As BlockReference, tr As Transaction, db As Database)
        ' Handle AttributeReference in AttributeCollection
        If blockRef.AttributeCollection IsNot Nothing Then
            ' Attribute references belong to the insert rather than the definition, so the
            ' definition walk below never reaches them.
            For Each objId As ObjectId In blockRef.AttributeCollection
                Dim attRef As AttributeReference = TryCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), AttributeReference)
                If attRef IsNot Nothing Then
                    If attRef.Color.IsByLayer Then
                        Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                        Dim originalLayer As LayerTableRecord = tr.GetObject(lt(attRef.Layer), OpenMode.ForRead)
                        attRef.Color = originalLayer.Color
                    End If
                    attRef.Layer = "0"
                End If
            Next
        End If

        ' Handle objects in the block definition
        Dim blockDef As BlockTableRecord = tr.GetObject(blockRef.BlockTableRecord, OpenMode.ForRead)
        For Each objId As ObjectId In blockDef
            ' Definition entities are opened for write with the locked-layer override, just as in
            ' the model-space pass.
            Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), Entity)
            If ent IsNot Nothing Then
                If TypeOf ent Is BlockReference Then
                    ' Recursively process nested blocks
                    Dim nestedBlockRef As BlockReference = DirectCast(ent, BlockReference)
                    ProcessBlockReference(nestedBlockRef, tr, db)
                End If
                ' Dimensions and all other entities get the same treatment: copy the ByLayer
                ' colour, then set layer "0".
                If TypeOf ent Is Dimension Then
                    ' Handle Dimension objects separately
                    Dim dim1 As Dimension = DirectCast(ent, Dimension)
                    If dim1.Color.IsByLayer Then
                        Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                        Dim originalLayer As LayerTableRecord = tr.GetObject(lt(dim1.Layer), OpenMode.ForRead)
                        dim1.Color = originalLayer.Color
                    End If
                    dim1.Layer = "0"
                Else
                    ' Convert other entities to Layer 0, keeping original color
                    If ent.Color.IsByLayer Then
                        Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                        Dim originalLayer As LayerTableRecord = tr.GetObject(lt(ent.Layer), OpenMode.ForRead)
                        ent.Color = originalLayer.Color
                    End If
                    ent.Layer = "0"
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works only on the current selection and does not walk block definitions.
    ''' </summary>
    <CommandMethod("FLAT")>
    Public Sub FlattenToZero()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' An empty TypedValue array places no restriction on object type, so any object can be
            ' picked. Only the type checks below decide what changes.
            Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {}))
            If psr.Status = PromptStatus.OK Then
                Dim ss As SelectionSet = psr.Value
                For Each objId As ObjectId In ss.GetObjectIds()
                    ' DirectCast assumes every selected object is an Entity.
                    Dim ent As Entity = DirectCast(tr.GetObject(objId, OpenMode.ForWrite, False, True), Entity)
                    If TypeOf ent Is DBPoint Then
                        Dim point = DirectCast(ent, DBPoint)
                        ' Only Z is replaced. A point at (5, 3, 12) ends at (5, 3, 0).
                        point.Position = New Point3d(point.Position.X, point.Position.Y, 0)
                    ElseIf TypeOf ent Is BlockReference Then
                        Dim blockRef = DirectCast(ent, BlockReference)
                        ' Only the insertion point moves. Geometry inside the block definition
                        ' keeps its own Z values.
                        blockRef.Position = New Point3d(blockRef.Position.X, blockRef.Position.Y, 0)
                    End If
                Next
                ' Commit runs only after a successful selection. On cancel the transaction is
                ' disposed with nothing modified.
                tr.Commit()
            Else
                ed.WriteMessage("No objects selected.")
            End If
        End Using
    End Sub
End Class
