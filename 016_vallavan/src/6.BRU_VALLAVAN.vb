' Converts the selected block references into loose geometry in the current space. For each block,
' every visible attribute is first recreated as a standalone single-line text that copies the
' attribute's placement and styling. The block is then exploded, its visible pieces other than
' attribute definitions are appended, and the original reference is erased. All blocks are handled
' in one transaction that is committed only after the last one, so an exception discards every
' change and the error is reported on the command line.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Public Class BRU_VALLAVAN_Command
    <CommandMethod("BRU_VALLAVAN")>
    Public Sub BruVallavan()
        ' Without an active drawing there is no editor to report to, so the command ends silently.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return

        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Chọn tất cả các block
        Dim blockSelection As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(CInt(DxfCode.Start), "INSERT")}))

        ' This covers both a cancelled prompt and an empty pick. The filter admits only INSERT
        ' entities, which are block references.
        If blockSelection.Status <> PromptStatus.OK Then
            ed.WriteMessage(vbLf & "No blocks selected or command cancelled.")
            Return
        End If

        Try
            ' If an exception escapes before Commit, disposing the transaction aborts it, so no
            ' block is left half converted.
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                ' Mở không gian model để vẽ đối tượng mới
                Dim space As BlockTableRecord = trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                For Each objId As ObjectId In blockSelection.Value.GetObjectIds()
                    ' Lấy đối tượng block
                    Dim blockRef As BlockReference = TryCast(trans.GetObject(objId, OpenMode.ForWrite), BlockReference)

                    ' Skips any id that does not cast to a block reference.
                    If blockRef Is Nothing Then Continue For

                    ' Duyệt qua tất cả các thuộc tính (attributes) của block
                    Dim attributeCollection As AttributeCollection = blockRef.AttributeCollection
                    ' Attribute values are captured from the references here because the block is
                    ' exploded afterwards and attribute definitions are dropped from the exploded
                    ' pieces.
                    For Each attId As ObjectId In attributeCollection
                        ' The attribute is opened read-only because it is only read; its values go
                        ' to a new text entity.
                        Dim attRef As AttributeReference = TryCast(trans.GetObject(attId, OpenMode.ForRead), AttributeReference)
                        ' Chuyển thuộc tính thành đối tượng văn bản dạng edit
                        If attRef IsNot Nothing AndAlso attRef.Visible AndAlso Not attRef.Invisible Then
                            ' Tạo đối tượng DBText để thay thế thuộc tính
                            Dim dbText As New DBText()
                            ' Defaults are applied first so that properties not copied below take
                            ' the drawing's current values. The copied properties then override
                            ' them.
                            dbText.SetDatabaseDefaults()
                            dbText.Position = attRef.Position
                            dbText.Height = attRef.Height
                            dbText.TextString = attRef.TextString
                            dbText.Rotation = attRef.Rotation
                            dbText.TextStyleId = attRef.TextStyleId
                            dbText.Layer = attRef.Layer
                            dbText.Color = attRef.Color
                            dbText.LinetypeId = attRef.LinetypeId
                            dbText.WidthFactor = attRef.WidthFactor
                            dbText.Oblique = attRef.Oblique
                            dbText.HorizontalMode = attRef.HorizontalMode
                            dbText.VerticalMode = attRef.VerticalMode
                            ' The alignment point is only copied for justified text. Left-baseline
                            ' text is anchored by Position alone, while a middle-centre attribute,
                            ' for example, needs its AlignmentPoint copied.
                            If attRef.HorizontalMode <> TextHorizontalMode.TextLeft OrElse attRef.VerticalMode <> TextVerticalMode.TextBase Then
                                dbText.AlignmentPoint = attRef.AlignmentPoint
                            End If
                            ' Thêm đối tượng mới vào không gian model
                            space.AppendEntity(dbText)
                            ' Registering the new text ties it to the transaction's commit or
                            ' rollback.
                            trans.AddNewlyCreatedDBObject(dbText, True)
                        End If
                    Next

                    Using explodedParts As New DBObjectCollection()
                        ' Explode fills the collection with new entities that are not yet in the
                        ' database; the Using block disposes the collection afterwards.
                        blockRef.Explode(explodedParts)
                        ' Duyệt qua các đối tượng đã explode và chuyển vào model
                        For Each obj As DBObject In explodedParts
                            Dim ent As Entity = TryCast(obj, Entity)
                            ' Bỏ qua AttributeDefinition và các đối tượng invisible
                            If ent IsNot Nothing AndAlso Not (TypeOf ent Is AttributeDefinition) AndAlso ent.Visible Then
                                space.AppendEntity(ent)
                                trans.AddNewlyCreatedDBObject(ent, True)
                            Else
                                ' Pieces that are not appended were never added to the database,
                                ' so they are disposed here.
                                obj.Dispose()
                            End If
                        Next
                    End Using
                    ' The reference was opened for write so it can be erased after its content has
                    ' been copied.
                    blockRef.Erase()
                Next
                trans.Commit()
            End Using
            ' Reached only after Commit has succeeded.
            ed.WriteMessage(vbLf & "BRU_VALLAVAN completed successfully.")
        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Error in BRU_VALLAVAN: " & ex.Message)
        End Try
    End Sub
End Class
