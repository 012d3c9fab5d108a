' Extension and helper routines for AutoCAD block references and drawing setup. One routine copies
' layers, dimension styles and named block definitions that the current drawing lacks from a DWG
' on disk. The others read and write attribute text and dynamic block properties on a
' BlockReference. Attribute and property edits run in transactions on
' HostApplicationServices.WorkingDatabase, except Initial, which uses the caller's transaction and
' expects the reference to be writable in it. The ObjectId overload of [Property] opens the
' reference for write and then hands it to the BlockReference overload, which does the matching
' and unit conversion.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Tao_Thep
    Module BlockReferenceExtensions
        ''' <summary>
        ''' Copies from dwgpath, in three independent passes, each layer, dimension style or block
        ''' definition whose name does not yet exist in the working database. Each pass has its own
        ''' Try, so a failure in one pass shows a message box but does not stop the later passes or
        ''' the final commits.
        ''' </summary>
        Public Sub InitialDWG(dwgpath As String, Optional dimstyle As Boolean = True, Optional layer As Boolean = True, Optional block As Boolean = True)
            ' A missing file is silently ignored: nothing is copied and no message is shown.
            If Not File.Exists(dwgpath) Then Return

            Dim db As Database = HostApplicationServices.WorkingDatabase
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' Database(False, True) creates an empty database with no default drawing and no
                ' document, so ReadDwgFile can fill it from the file.
                Using dbSource As Database = New Database(False, True)
                ' The file is opened with FileShare.Read, so other processes can still read it
                ' while it is loaded here.
                dbSource.ReadDwgFile(dwgpath, FileShare.Read, True, "")
                Using trSource As Transaction = dbSource.TransactionManager.StartTransaction
                    If layer Then
                        Try
                            Dim lTb As LayerTable = TryCast(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)

                            Dim layIdMap As ObjectIdCollection = New ObjectIdCollection
                            Dim lTbblSource As LayerTable = TryCast(trSource.GetObject(dbSource.LayerTableId, OpenMode.ForRead), LayerTable)

                            For Each layId As ObjectId In lTbblSource
                                Using lrs As LayerTableRecord = TryCast(trSource.GetObject(layId, OpenMode.ForRead, False), LayerTableRecord)

                                    ' Only names absent from the target are queued. Because of
                                    ' this, the Replace option below never overwrites a layer that
                                    ' already exists; existing ones are only reported.
                                    If Not lTb.Has(lrs.Name) Then
                                        layIdMap.Add(layId)
                                        EDs.Princ("Layer is copied: " & lrs.Name, "")
                                    Else
                                        EDs.Princ("Layer is exists: " & lrs.Name, "")
                                    End If
                                End Using
                            Next
                            Dim ids As IdMapping = New IdMapping

                            ' WblockCloneObjects copies the queued records, and the objects they
                            ' depend on, into the target layer table. An empty collection copies
                            ' nothing.
                            dbSource.WblockCloneObjects(layIdMap, db.LayerTableId, ids, DuplicateRecordCloning.Replace, False)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            MessageBox.Show($"Error while open file:{dwgpath}" & vbLf & ex.Message)
                        End Try
                    End If

                    If dimstyle Then
                        Try
                            Dim dimTb As DimStyleTable = TryCast(tr.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                            Dim dimIdMap As ObjectIdCollection = New ObjectIdCollection
                            Dim dimbSource As DimStyleTable = TryCast(trSource.GetObject(dbSource.DimStyleTableId, OpenMode.ForRead), DimStyleTable)

                            For Each DimId As ObjectId In dimbSource
                                Using lrs As DimStyleTableRecord = TryCast(trSource.GetObject(DimId, OpenMode.ForRead, False), DimStyleTableRecord)

                                    ' Unlike the layer pass, dimension styles that already exist
                                    ' are skipped without a printed message.
                                    If Not dimTb.Has(lrs.Name) Then
                                        dimIdMap.Add(DimId)
                                        EDs.Princ("DimStyle is copied: " & lrs.Name, "")
                                    End If
                                End Using
                            Next
                            Dim ids As IdMapping = New IdMapping

                            dbSource.WblockCloneObjects(dimIdMap, db.DimStyleTableId, ids, DuplicateRecordCloning.Replace, False)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            MessageBox.Show($"Error while open file:{dwgpath}" & vbLf & ex.Message)
                        End Try
                    End If

                    If block Then
                        Try
                            Dim bTb As BlockTable = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                            Dim calloutIdMap As ObjectIdCollection = New ObjectIdCollection
                            Dim calloutbSource As BlockTable = TryCast(trSource.GetObject(dbSource.BlockTableId, OpenMode.ForRead), BlockTable)

                            For Each BlockId As ObjectId In calloutbSource
                                Dim blk As BlockTableRecord = TryCast(trSource.GetObject(BlockId, OpenMode.ForRead, False), BlockTableRecord)

                                ' Anonymous blocks, such as dynamic block variants, and layout
                                ' blocks (model and paper space) are excluded; only named
                                ' definitions the target lacks are copied.
                                If Not bTb.Has(blk.Name) AndAlso Not blk.IsAnonymous AndAlso Not blk.IsLayout Then
                                    calloutIdMap.Add(BlockId)
                                End If
                            Next
                            Dim ids As IdMapping = New IdMapping

                            ' Ignore keeps the target's own copy when a nested block or other
                            ' dependent record with the same name already exists, instead of
                            ' overwriting it.
                            dbSource.WblockCloneObjects(calloutIdMap, db.BlockTableId, ids, DuplicateRecordCloning.Ignore, False)
                        Catch ex As System.Exception
                            MessageBox.Show($"Error while open file:{dwgpath}" & vbLf & ex.Message)
                        End Try
                    End If
                    trSource.Commit()
                End Using
                ' CloseInput(True) finishes reading the whole file into memory and releases the
                ' file before the side database is disposed.
                dbSource.CloseInput(True)
                End Using
                tr.Commit()
            End Using
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Public Function RealName(br As BlockReference) As String
            ' Returns an empty string for Nothing. For a dynamic block, br.Name is the name of its
            ' anonymous variant, so the name of the defining block is read through
            ' DynamicBlockTableRecord instead.
            RealName = ""
            If br Is Nothing Then Return ""
            If br.IsDynamicBlock Then
                ' Uses the reference's own database when it has one, so references that have not
                ' yet been added to a database fall back to the working database.
                Using tr As Transaction = If(br.Database IsNot Nothing, br.Database, HostApplicationServices.WorkingDatabase).TransactionManager.StartTransaction
                    Dim btr As BlockTableRecord = TryCast(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    RealName = btr.Name
                    tr.Commit()
                End Using
            Else
                RealName = br.Name
            End If
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function Initial(br As BlockReference, tr As Transaction, Optional _db As Database = Nothing) As List(Of AttributeReference)
            ' Builds an AttributeReference on br for each non-constant AttributeDefinition in the
            ' block definition, and returns them in definition order. br must already be open for
            ' write in tr.
            Dim db As Database = If(_db, HostApplicationServices.WorkingDatabase)
            Dim atts As List(Of AttributeReference) = New List(Of AttributeReference)
            ' The definition is looked up by RealName, so a dynamic block reference gets the
            ' attributes of its defining block rather than of its anonymous variant.
            Dim btrId As ObjectId = Tbls.Search(db, RealName(br), Tbls.TBType.Block)
            ' No matching definition gives an empty list, and br is left unchanged.
            If btrId = ObjectId.Null Then Return atts
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
            If btr IsNot Nothing Then
                For Each entId As ObjectId In btr
                    Dim obj As DBObject = entId.GetObject(OpenMode.ForRead)
                    Dim attDef As AttributeDefinition = TryCast(obj, AttributeDefinition)
                    ' Constant definitions are skipped because their text comes from the
                    ' definition and needs no per-reference AttributeReference.
                    If attDef IsNot Nothing AndAlso Not attDef.Constant Then
                        Dim attRef As AttributeReference = New AttributeReference
                        ' SetAttributeFromBlock applies br.BlockTransform, so each attribute takes
                        ' the insertion point, scale and rotation of the reference.
                        attRef.SetAttributeFromBlock(attDef, br.BlockTransform)
                        ' A "?BlockRefId" placeholder in the default text is replaced with an
                        ' _ObjId field code that holds this reference's object id. The attribute
                        ' can then show a field that points back to its own block reference.
                        attRef.TextString = attRef.getTextWithFieldCodes().Replace("?BlockRefId", "%<\_ObjId " & br.ObjectId.OldIdPtr.ToString() & ">%")
                        br.AttributeCollection.AppendAttribute(attRef)
                        ' The new attribute must be registered with tr after it is appended, or it
                        ' is not committed with the transaction.
                        tr.AddNewlyCreatedDBObject(attRef, True)
                        atts.Add(attRef)
                    End If
                Next
            End If
            Return atts
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetProperty(src As Object, propName As String) As Object
            ' Looks up a public instance property by name, ignoring case, and returns Nothing when
            ' no such property exists.
            Dim prop As System.Reflection.PropertyInfo = src.GetType().GetProperty(propName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
            Return If(prop IsNot Nothing, prop.GetValue(src, Nothing), Nothing)
        End Function


        <System.Runtime.CompilerServices.Extension()>
        Function Attribute(Br As BlockReference, tag As String, Optional value As String = Nothing) As String
            ' Reads the attribute text when value is Nothing, and otherwise writes value into it;
            ' the setter form always returns "". Tags are compared case-insensitively, and when
            ' several attributes share a tag, a read returns the last one found.
            Attribute = ""
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                For Each id As ObjectId In Br.AttributeCollection
                    Dim attRef As AttributeReference = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
                    If attRef IsNot Nothing AndAlso attRef.Tag.ToUpper() = tag.ToUpper Then

                        If value Is Nothing Then
                            Attribute = attRef.TextString
                        Else
                            Try
                                ' Attributes are opened for read and are upgraded only when
                                ' writing. A failed upgrade or write is swallowed, so the call
                                ' returns without any sign of failure.
                                attRef.UpgradeOpen()
                                attRef.TextString = value
                            Catch
                            End Try

                        End If

                    End If

                Next
                tr.Commit()
            End Using
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Sub SetAttributes(Br As BlockReference, ParamArray tagandvalue() As String)
            ' Arguments are tag/value pairs, for example SetAttributes(br, "NO", "12", "NAME",
            ' "A1"). With fewer than two arguments there is no complete pair, so nothing is done.
            If tagandvalue.Length < 2 Then Return
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                For Each id As ObjectId In Br.AttributeCollection

                    Dim attRef As AttributeReference = TryCast(tr.GetObject(id, OpenMode.ForWrite), AttributeReference)
                    ' Null and constant attributes are left untouched; every other attribute is
                    ' compared against every tag in the list.
                    If attRef Is Nothing OrElse attRef.IsConstant Then
                    Else
                        ' The upper bound Length-2 makes t stop at the last complete pair. For
                        ' example, with 3 arguments t only takes the value 0, so a trailing tag
                        ' without a value is ignored.
                        For t As Integer = 0 To tagandvalue.Length - 1 - 1 Step 2
                            Dim tag As String = tagandvalue(t)
                            If attRef.Tag.ToUpper() = tag.ToUpper Then
                                attRef.TextString = tagandvalue(t + 1)
                            End If
                        Next
                    End If
                Next
                tr.Commit()
            End Using
        End Sub

        <System.Runtime.CompilerServices.Extension()>
        Sub SetPros(br As BlockReference, ParamArray objs() As Object)
            ' objs is read as name/value pairs. For each dynamic property, the first pair whose
            ' name matches (ignoring case) is applied, and then the inner loop moves to the next
            ' property.
            If br Is Nothing Then Return
            Dim pName As String = Nothing
            For Each pro As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                For po As Integer = 0 To objs.Length - 1 Step 2
                    pName = TryCast(objs(po), String)
                    ' A non-string item in a name position skips that pair.
                    If pName Is Nothing Then Continue For
                    Dim value As Object = objs(po + 1)
                    Try
                        If pro.PropertyName.ToUpper() = pName.ToUpper AndAlso Not pro.ReadOnly Then
                            If pro.UnitsType = DynamicBlockReferencePropertyUnitsType.NoUnits Then
                                ' Properties without units whose current value is a Short get the
                                ' value converted to a Short; otherwise they get the value's
                                ' string form.
                                If pro.Value.GetType() = GetType(Int16) Then
                                    pro.Value = CShort(Maths.CInt(value.ToString, 0))
                                Else
                                    pro.Value = value.ToString
                                End If

                            ElseIf (pro.UnitsType = DynamicBlockReferencePropertyUnitsType.Angular) Then
                                ' Angular values are given in degrees and stored in radians; for
                                ' example, 90 becomes 90 × π / 180 ≈ 1.5708.
                                pro.Value = Maths.CDouble(value, 1) * Math.PI / 180
                            Else

                                pro.Value = Maths.CDouble(value, 1)
                            End If
                            Exit For

                        End If
                    Catch ex As System.Exception
                        ' A failed assignment is printed and the remaining pairs are still tried
                        ' for this property.
                        EDs.Princ("SetPros Error at: " & pro.PropertyName & " " & Convert.ToString(value) & " " & ex.Message, "")
                    End Try

                Next
            Next

        End Sub


        <System.Runtime.CompilerServices.Extension()>
        Public Function DoubleProperty(br As BlockReference, pros As String, Optional value As Double = Nothing) As Double
            DoubleProperty = value
            Try
                Dim val = [Property](br, pros)
                ' The property value is converted to Double late-bound; a value that cannot be
                ' converted lands in the Catch, and the fallback is kept.
                If val IsNot Nothing Then DoubleProperty = val
            Catch ex As System.Exception
            End Try

        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function StringProperty(br As BlockReference, pros As String, Optional value As String = "") As String
            StringProperty = value
            Try
                ' Returns the fallback when the property is missing or its value is Nothing.
                StringProperty = If([Property](br, pros), value)
            Catch ex As System.Exception
            End Try

        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function [Property](id As ObjectId, pros As String, Optional value As Object = Nothing) As Object
            [Property] = Nothing
            Dim db = HostApplicationServices.WorkingDatabase
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Try
                    ' The reference is opened for write even when only reading, so the
                    ' BlockReference overload can also set a value. A non-block id gives Nothing
                    ' here.
                    Dim bkRef As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForWrite), BlockReference)
                    ' Errors are printed and the result stays Nothing. The transaction is
                    ' committed either way, so any change that succeeded is kept.
                    [Property] = [Property](bkRef, pros, value)
                Catch ex As System.Exception
                    EDs.Princ(ex.Message, "")
                End Try
                tr.Commit()
            End Using
        End Function


        <System.Runtime.CompilerServices.Extension()>
        Public Function [Property](br As BlockReference, pros As String, Optional value As Object = Nothing) As Object
            [Property] = Nothing
            Try
                ' With no value the call is a read, returning the first property whose name
                ' matches (ignoring case). Otherwise the call is a write and returns Nothing; the
                ' conversion rules match those in SetPros.
                If value Is Nothing Then
                    For Each pro As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                        If pro.PropertyName.ToUpper() = pros.ToUpper() Then Return pro.Value
                    Next
                Else
                    For Each pro As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                        Try
                            If pro.PropertyName.ToUpper() = pros.ToUpper() AndAlso Not pro.ReadOnly Then
                                If pro.UnitsType = DynamicBlockReferencePropertyUnitsType.NoUnits Then
                                    If pro.Value.GetType() = GetType(Int16) Then
                                        pro.Value = CShort(Maths.CInt(value.ToString, 0))
                                    Else
                                        pro.Value = value.ToString
                                    End If

                                ElseIf (pro.UnitsType = DynamicBlockReferencePropertyUnitsType.Angular) Then
                                    ' Degrees given by the caller are stored as radians, as in
                                    ' SetPros.
                                    pro.Value = Maths.CDouble(value, 1) * Math.PI / 180
                                Else

                                    pro.Value = Maths.CDouble(value, 1)
                                End If

                                ' Only the first writable property with a matching name is set;
                                ' errors on a single property are swallowed silently.
                                Exit For

                            End If
                        Catch ex As System.Exception
                        End Try

                    Next
                End If
            Catch ex As System.Exception
                ' Errors outside the per-property Try, such as a null br or pros, are printed and
                ' the result stays Nothing.
                EDs.Princ(ex.Message, "")
            End Try


        End Function


    End Module
End Namespace
