' Extension helpers for AutoCAD block references and drawings. They import missing layers,
' dimension styles and block definitions from another DWG into the working database. They also
' resolve the definition name behind a reference and create attribute references from that
' definition. Attributes and dynamic block properties can be read or written by case-insensitive
' name. Attribute, SetAttributes and the ObjectId overload of Property open their own transaction
' on the working database, so the objects they touch must belong to it, while Initial works inside
' the caller's transaction. Initial finds its definition through RealName, DoubleProperty and
' StringProperty read through the BlockReference overload of Property, and SetPros repeats that
' overload's write conversions.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Namespace Mat_Bang_Dam
    Friend Module BlockReferenceExtensions
        ''' <summary>
        ''' Extension on a file path that reads the DWG into a side database. For each enabled
        ''' category it copies into the working drawing only the records whose names the working
        ''' drawing lacks, so existing layers, dimension styles and blocks there are left as they
        ''' are. A missing file makes it return without any message.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Sub InitialDWG(ByVal dwgpath As String, Optional ByVal dimstyle As Boolean = True, Optional ByVal layer As Boolean = True, Optional ByVal block As Boolean = True)
            Dim names As String = dwgpath
            If Not System.IO.File.Exists(names) Then Exit Sub
            Dim _db As Database = HostApplicationServices.WorkingDatabase
            ' The working database's transaction stays open around the whole import so its symbol
            ' tables can be read for the name checks, and it is committed last, after the side
            ' database has been closed.
            Using tr As Transaction = _db.TransactionManager.StartTransaction
                ' Built without default contents and without a document, so the database holds
                ' only what ReadDwgFile loads.
                Using db As New Database(False, True)
                db.ReadDwgFile(dwgpath, FileShare.Read, True, "")
                Using acTrans As Transaction = db.TransactionManager.StartTransaction
                    If layer Then
                        Try
                            ' The target drawing's layer table is opened read-only and is used
                            ' only to test names.
                            Dim lyt As LayerTable = TryCast(tr.GetObject(_db.LayerTableId, OpenMode.ForRead), LayerTable)
                            Dim ids As New ObjectIdCollection
                            Dim lyr As LayerTable = TryCast(acTrans.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                            Dim ltr As LayerTableRecord
                            For Each id As ObjectId In lyr
                                ltr = TryCast(acTrans.GetObject(id, OpenMode.ForRead, False), LayerTableRecord)
                                ' Only layers absent from the target are queued; layers that
                                ' already exist are reported and skipped.
                                If lyt.Has(ltr.Name) = False Then
                                    ids.Add(id)
                                    EDs.Princ("Layer is copied: " & ltr.Name, "")
                                Else
                                    EDs.Princ("Layer is exists: " & ltr.Name, "")
                                End If
                                ltr.Dispose()
                            Next
                            Dim mapping As New IdMapping()
                            ' All queued layers are cloned into the target's layer table in one
                            ' call; the mapping is a required argument and is not read afterwards.
                            db.WblockCloneObjects(ids, _db.LayerTableId, mapping, DuplicateRecordCloning.Replace, False)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ' A failed layer import is shown to the user, and the dimension style
                            ' and block steps still run; only AutoCAD runtime exceptions reach
                            ' this handler.
                            System.Windows.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
                        End Try
                    End If
                    If dimstyle Then
                        Try
                            Dim dsty As DimStyleTable = TryCast(tr.GetObject(_db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                            Dim ids As New ObjectIdCollection
                            Dim dimsty As DimStyleTable = TryCast(acTrans.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                            Dim dimtr As DimStyleTableRecord
                            For Each id As ObjectId In dimsty
                                dimtr = TryCast(acTrans.GetObject(id, OpenMode.ForRead, False), DimStyleTableRecord)
                                ' Unlike the layer step, dimension styles that already exist are
                                ' skipped without a message.
                                If dsty.Has(dimtr.Name) = False Then
                                    ids.Add(id)
                                    EDs.Princ("DimStyle is copied: " & dimtr.Name, "")
                                End If
                                dimtr.Dispose()
                            Next
                            Dim mapping As New IdMapping()
                            db.WblockCloneObjects(ids, _db.DimStyleTableId, mapping, DuplicateRecordCloning.Replace, False)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            System.Windows.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
                        End Try
                    End If
                    If block Then
                        Try
                            Dim blktb As BlockTable = TryCast(tr.GetObject(_db.BlockTableId, OpenMode.ForRead), BlockTable)
                            Dim ids As New ObjectIdCollection
                            Dim bt As BlockTable = TryCast(acTrans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                            Dim btr As BlockTableRecord
                            For Each id As ObjectId In bt
                                btr = TryCast(acTrans.GetObject(id, OpenMode.ForRead, False), BlockTableRecord)
                                ' Anonymous blocks and layout blocks such as model and paper space
                                ' are not queued; only named blocks missing from the target are.
                                If blktb.Has(btr.Name) = False AndAlso btr.IsAnonymous = False AndAlso btr.IsLayout = False Then
                                    ids.Add(id)
                                End If
                            Next
                            Dim mapping As New IdMapping()
                            ' Blocks use Ignore, so when a cloned record meets a same-named record
                            ' already in the target, the target's record is kept.
                            db.WblockCloneObjects(ids, _db.BlockTableId, mapping, DuplicateRecordCloning.Ignore, False)
                        Catch ex As System.Exception
                            ' This handler catches any exception, which is broader than the
                            ' handlers of the layer and dimension style steps.
                            System.Windows.MessageBox.Show("Error while open file:" & dwgpath & vbLf & ex.Message)
                        End Try
                    End If
                    ' Reached after all enabled steps, including steps whose errors were caught
                    ' above.
                    acTrans.Commit()
                End Using
                ' Finishes loading and releases the source file before the side database is
                ' disposed.
                db.CloseInput(True)
                End Using
                tr.Commit()
            End Using
        End Sub
        ''' <summary>
        ''' Returns the name of the definition a reference shows. A dynamic block reference's own
        ''' Name can be an anonymous variant, so its name is read from DynamicBlockTableRecord
        ''' instead. A null reference gives an empty string. The lookup runs on the reference's
        ''' database, or on the working database when the reference has none.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function RealName(ByVal br As BlockReference) As String
            Dim sname As String = ""
            If br IsNot Nothing AndAlso br.IsDynamicBlock Then
                Using tr = (If(br.Database IsNot Nothing, br.Database, HostApplicationServices.WorkingDatabase)).TransactionManager.StartTransaction
                    Dim block As BlockTableRecord = TryCast(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    sname = block.Name
                    tr.Commit()
                End Using
            ElseIf br IsNot Nothing AndAlso br.IsDynamicBlock = False Then
                sname = br.Name
            End If
            Return sname
        End Function

        ''' <summary>
        ''' Builds attribute references from the non-constant attribute definitions of the
        ''' reference's definition and returns them. The definition is found by RealName in db,
        ''' which falls back to the working database. An unknown name gives an empty list. The
        ''' reference must be open for write in tr, which also takes ownership of the new
        ''' attributes, so the caller commits them. Existing attributes are not checked, so each
        ''' call appends another full set.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function Initial(ByVal br As BlockReference, ByVal tr As Transaction, Optional ByVal _db As Database = Nothing) As List(Of AttributeReference)
            Dim db As Database = If(_db, HostApplicationServices.WorkingDatabase)
            Dim attrefs As List(Of AttributeReference) = New List(Of AttributeReference)
            Dim i_block As ObjectId = Tbls.Search(db, br.RealName(), Tbls.TBType.Block)
            If i_block = ObjectId.Null Then Return attrefs
            Dim block As BlockTableRecord = TryCast(tr.GetObject(i_block, OpenMode.ForRead), BlockTableRecord)
            If block IsNot Nothing Then
                For Each id2 As ObjectId In block
                    ' GetObject without a transaction argument uses the database's top
                    ' transaction, so tr must be the active one.
                    Dim objtr As DBObject = id2.GetObject(OpenMode.ForRead)
                    Dim attdef As AttributeDefinition = TryCast(objtr, AttributeDefinition)
                    ' Constant attributes are skipped because their value lives in the definition,
                    ' not in each reference.
                    If attdef IsNot Nothing AndAlso attdef.Constant = False Then
                        Dim attref As AttributeReference = New AttributeReference()
                        ' Copies the definition's settings and places the attribute through the
                        ' reference's transform, so position, rotation and scale follow the
                        ' insertion.
                        attref.SetAttributeFromBlock(attdef, br.BlockTransform)
                        ' Field codes that contain the placeholder ?BlockRefId are pointed at this
                        ' reference by inserting its object id in field syntax; this needs the
                        ' reference to already be in a database.
                        attref.TextString = attref.getTextWithFieldCodes.Replace("?BlockRefId", "%<\_ObjId " & br.ObjectId.OldIdPtr.ToString() & ">%")
                        br.AttributeCollection.AppendAttribute(attref)
                        tr.AddNewlyCreatedDBObject(attref, True)
                        attrefs.Add(attref)
                    End If
                Next
            End If
            Return attrefs
        End Function

        ''' <summary>
        ''' Reads a public instance property of any object through reflection, matching the name
        ''' without regard to case. An unknown name returns Nothing, and a null src throws because
        ''' GetType is called on it.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function GetProperty(ByVal src As Object, ByVal propName As String) As Object
            ' Lấy kiểu
            Dim t As Type = src.GetType()
            ' Lấy thuộc tính
            Dim pi As System.Reflection.PropertyInfo = t.GetProperty(propName, System.Reflection.BindingFlags.Public Or
                                                                               System.Reflection.BindingFlags.Instance Or
                                                                               System.Reflection.BindingFlags.IgnoreCase)
            If pi IsNot Nothing Then
                Return pi.GetValue(src, Nothing)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Gets or sets an attribute value by tag, matched case-insensitively. With value omitted
        ''' it returns the text of the matching attribute, or of the last one if several share the
        ''' tag, or an empty string when none matches. With a value it writes that value and returns
        ''' an empty string.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function Attribute(ByVal br As BlockReference, ByVal tag As String, Optional ByVal value As String = Nothing) As String
            Dim res As String = ""
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                For Each id1 As ObjectId In br.AttributeCollection
                    Dim attref As AttributeReference = TryCast(tr.GetObject(id1, OpenMode.ForRead), AttributeReference)
                    If attref IsNot Nothing AndAlso attref.Tag.ToUpper = tag.ToUpper Then
                        If value Is Nothing Then
                            res = attref.TextString
                        Else
                            Try
                                ' The attribute was opened for read, so it must be upgraded before
                                ' writing; if the upgrade or the write fails, the error is ignored
                                ' and the text stays unchanged.
                                attref.UpgradeOpen()
                                attref.TextString = value
                            Catch
                            End Try
                        End If
                    End If
                Next
                tr.Commit()
            End Using
            Return res
        End Function

        ''' <summary>
        ''' Writes several attributes in one transaction from alternating tag and value arguments,
        ''' e.g. ("A", "1", "B", "2"). Tags match case-insensitively, constant attributes are
        ''' skipped, and unmatched tags change nothing.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Sub SetAttributes(ByVal br As BlockReference, ByVal ParamArray tagandvalue() As String)
            ' Fewer than two arguments cannot form a pair, so no transaction is started.
            If tagandvalue.Length < 2 Then Exit Sub
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                For Each id1 As ObjectId In br.AttributeCollection
                    Dim attref As AttributeReference = TryCast(tr.GetObject(id1, OpenMode.ForWrite), AttributeReference)
                    If attref Is Nothing OrElse attref.IsConstant = True Then
                        Continue For
                    End If
                    ' Steps over complete pairs only. With five arguments the bound is 3, so i
                    ' takes 0 and 2 and the fifth item is ignored. When a tag appears twice, the
                    ' later pair is written last and wins.
                    For i = 0 To tagandvalue.Length - 1 - 1 Step 2
                        Dim tag As String = tagandvalue(i)
                        If attref.Tag.ToUpper = tag.ToUpper Then
                            attref.TextString = tagandvalue(i + 1)
                        End If
                    Next
                Next
                tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Sets dynamic block properties from alternating name and value arguments, and the
        ''' reference must be open for write. Each property takes the first pair whose name matches
        ''' it case-insensitively, and read-only properties are left alone. Name slots that are not
        ''' strings are skipped. An assignment error is reported through EDs.Princ and the loop
        ''' moves on.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Sub SetPros(ByVal br As BlockReference, ByVal ParamArray objs As Object())
            If br Is Nothing Then Exit Sub
            Dim sname As String = Nothing
            For Each pp As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                For i As Integer = 0 To objs.Length - 1 Step 2
                    sname = TryCast(objs(i), String)
                    If sname IsNot Nothing Then
                        Dim value As Object = objs(i + 1)
                        Try
                            If pp.PropertyName.ToUpper = sname.ToUpper AndAlso pp.ReadOnly = False Then
                                ' The value is converted to suit the unit type: a unitless
                                ' property holding a Short gets an integer, other unitless
                                ' properties get text, angles are taken in degrees, and all other
                                ' types get a Double.
                                If pp.UnitsType = DynamicBlockReferencePropertyUnitsType.NoUnits Then
                                    If pp.Value.GetType Is GetType(Short) Then
                                        pp.Value = CShort(Maths.CInt(value.ToString, 0))
                                    Else
                                        pp.Value = value.ToString
                                    End If
                                ElseIf pp.UnitsType = DynamicBlockReferencePropertyUnitsType.Angular Then
                                    ' Degrees are turned into radians, so an input of 90 becomes
                                    ' 90 × π / 180 ≈ 1.5708.
                                    pp.Value = Maths.CDouble(value, 1.0) * Math.PI / 180.0
                                Else
                                    pp.Value = Maths.CDouble(value, 1.0)
                                End If
                                ' Stops scanning pairs once this property is set, so a later pair
                                ' with the same name has no effect on it.
                                Exit For
                            End If
                        Catch ex As System.Exception
                            EDs.Princ("SetPros Error at: " & pp.PropertyName & " " & Convert.ToString(value) & " " & ex.Message, "")
                        End Try
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Reads a dynamic property as a Double. A missing property, or a value that CDbl cannot
        ''' convert, returns the supplied default, which is 0 unless another value is given.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function DoubleProperty(ByVal br As BlockReference, ByVal pros As String, Optional ByVal value As Double = 0) As Double
            Dim d As Double = value
            Try
                Dim ob = [Property](br, pros)
                If ob IsNot Nothing Then d = CDbl(ob)
            Catch
            End Try
            Return d
        End Function

        ''' <summary>
        ''' Reads a dynamic property as text. A missing property keeps the default, and a value that
        ''' is not a string is turned into text by implicit conversion.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function StringProperty(ByVal br As BlockReference, ByVal pros As String, Optional ByVal value As String = "") As String
            Dim d As String = value
            Try
                d = If([Property](br, pros), d)
            Catch
            End Try
            Return d
        End Function

        ''' <summary>
        ''' Opens the object behind id for write in a new transaction on the working database and
        ''' passes it to the BlockReference overload, so both reading and setting work from just an
        ''' id. If the object is not a block reference, the inner call fails inside its own handler
        ''' and Nothing is returned. Errors from opening the id are printed, and the transaction is
        ''' committed in either case.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function [Property](ByVal id As ObjectId, ByVal pros As String, Optional ByVal value As Object = Nothing) As Object
            Dim d As Object = Nothing
            Dim _db As Database = HostApplicationServices.WorkingDatabase
            Using tr As Transaction = _db.TransactionManager.StartTransaction
                Try
                    Dim br As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForWrite), BlockReference)
                    d = [Property](br, pros, value)
                Catch ex As System.Exception
                    EDs.Princ(ex.Message, "")
                End Try
                tr.Commit()
            End Using
            Return d
        End Function

        ''' <summary>
        ''' A value of Nothing means read, so a property cannot be set to Nothing through this call.
        ''' On a read it returns the first property whose name matches case-insensitively, or
        ''' Nothing. On a write it uses the same conversions as SetPros and then returns Nothing.
        ''' Errors on single properties are dropped silently, and only failures outside the loop are
        ''' printed.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function [Property](ByVal br As BlockReference, ByVal pros As String, Optional ByVal value As Object = Nothing) As Object
            Dim d As Object = Nothing
            Try
                ' GET PROPERTY
                If value Is Nothing Then
                    For Each pp As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                        If pp.PropertyName.ToUpper = pros.ToUpper Then
                            Return pp.Value
                        End If
                    Next
                Else
                    ' SET PROPERTY
                    For Each pp As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                        Try
                            If pp.PropertyName.ToUpper = pros.ToUpper AndAlso pp.ReadOnly = False Then
                                If pp.UnitsType = DynamicBlockReferencePropertyUnitsType.NoUnits Then
                                    If pp.Value.GetType Is GetType(Short) Then
                                        pp.Value = CShort(Maths.CInt(value.ToString, 0))
                                    Else
                                        pp.Value = value.ToString
                                    End If
                                ElseIf pp.UnitsType = DynamicBlockReferencePropertyUnitsType.Angular Then
                                    pp.Value = Maths.CDouble(value, 1.0) * Math.PI / 180.0
                                Else
                                    pp.Value = Maths.CDouble(value, 1.0)
                                End If
                                Exit For
                            End If
                        Catch ex As System.Exception
                        End Try
                    Next
                End If
            Catch ex As System.Exception
                EDs.Princ(ex.Message, "")
            End Try
            Return d
        End Function

    End Module
End Namespace
