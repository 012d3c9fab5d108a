' Helpers for AutoCAD drawing work: picking a layer by clicking a possibly nested entity, a rough
' closeness test between two curves, a combined bounding box for curves or object ids, and
' bursting a block reference into loose entities. BurstDBS collects three kinds of output: visible
' constant attribute definitions and visible non-empty attribute references, each turned into
' DBText by CopyTxtProsTo, plus the visible objects from Explode. The entities it returns are not
' appended to any block by this code.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Module ShopThepExts
    Public Function PickLayer(ed As Editor) As String
        Dim pnoR As New PromptNestedEntityOptions(vbLf & "Chọn Layer:")
        Dim per As PromptNestedEntityResult = ed.GetNestedEntity(pnoR)
        ' A cancelled or failed pick gives an empty string rather than Nothing.
        If per.Status <> PromptStatus.OK Then
            Return ""
        End If

        Using tr As Transaction = Curs.Start()
            Dim e = TryCast(tr.GetObject(per.ObjectId, OpenMode.ForRead), Entity)
            If e.IsNN Then
                Return e.Layer
            End If
            ' A picked object that is not an Entity also yields an empty string.
            Return ""
        End Using
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function CanIntersectsWith(c1 As Curve, c2 As Curve, Optional tol As Double = 0.51) As Boolean
        ' The test compares the distance between the two MiddleCenter points with tol times the
        ' summed lengths; with the default 0.51 and lengths 10 and 6, the limit is 8.16, so
        ' midpoints 8 apart give True and 9 apart give False.
        Return c1.MiddleCenter().DistanceTo(c2.MiddleCenter()) < tol * (c1.Length() + c2.Length())
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetExtents(_cvs As List(Of Curve)) As Extents3d
        Return Shop_Thep_Dam.ListCurveExt.GetExtentsAll(_cvs)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetExtents(_cvs As List(Of ObjectId)) As Extents3d
        Dim exts As New Extents3d
        ' The first bounds replace the default Extents3d so it is never merged into the result; an
        ' empty list returns that default.
        Dim hasAny As Boolean = False
        Dim db = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction
            _cvs.ForEach(Sub(x)
                             ' Every id must open as an Entity that has bounds.
                             Dim bounds = TryCast(tr.GetObject(x, OpenMode.ForRead), Entity).Bounds.Value
                             If hasAny Then
                                 exts.AddExtents(bounds)
                             Else
                                 exts = bounds
                                 hasAny = True
                             End If
                         End Sub)
            tr.Commit()
        End Using
        Return exts
    End Function
    Public Function BurstDBS(br As BlockReference) As DBObjectCollection
        Dim rs As New DBObjectCollection

        If br Is Nothing Then
            Return rs
        End If

        Dim dbos As New DBObjectCollection


        Dim db = HostApplicationServices.WorkingDatabase
        Using tr = db.TransactionManager.StartTransaction
            Dim mtx = br.BlockTransform
            Dim isUnity As Boolean = False
            Try
                ' The reference is moved back to the identity transform so exploded parts and
                ' texts come out in definition space; if this throws, isUnity stays False and only
                ' constant-definition texts get mtx applied one by one.
                CType(br, Entity).TransformBy(br.BlockTransform.Inverse)
                isUnity = True
            Catch
            End Try

            Dim btr = TryCast(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            'Lay tz btr
            For Each oid As ObjectId In btr
                ' Constant definitions have no attribute reference on the insert, so their text is
                ' built from the definition itself.
                If oid.ObjectClass.Name = "AcDbAttributeDefinition" Then
                    Dim a1 As AttributeDefinition = TryCast(tr.GetObject(oid, OpenMode.ForRead), AttributeDefinition)
                    If a1.Constant Then
                        If Not a1.Invisible Then
                            If a1.Visible Then
                                Dim txt As New DBText
                                CopyTxtProsTo(a1, txt, db, br)
                                If Not isUnity Then txt.TransformBy(mtx)
                                dbos.Add(txt)
                            End If
                        End If
                    End If
                End If
            Next

            'lay tz attref
            For Each oid As Object In br.AttributeCollection
                ' AttributeCollection may yield ObjectIds instead of objects, so anything that is
                ' not already a reference is opened through the transaction.
                Dim attRef As AttributeReference = TryCast(oid, AttributeReference)
                If attRef.IsNN Then
                    attRef = TryCast(oid, AttributeReference)
                Else
                    attRef = TryCast(tr.GetObject(oid, OpenMode.ForRead), AttributeReference)
                End If
                If attRef IsNot Nothing Then
                    If attRef.Invisible = False Then
                        If attRef.Visible Then
                            If Not String.IsNullOrEmpty(attRef.TextString) Then
                                Dim txt As New DBText
                                CopyTxtProsTo(attRef, txt, db, br)
                                dbos.Add(txt)
                            End If
                        End If
                    End If
                End If
            Next

            For Each ent As Entity In br.Explode()
                ' Attribute definitions from Explode are skipped because their texts were already
                ' produced from the definitions and references above.
                If TypeOf ent Is AttributeDefinition Then
                Else
                    If ent.Visible Then
                        dbos.Add(ent)
                    End If
                End If
            Next


            ' Every collected entity, attribute texts included, is moved back by mtx, then the
            ' reference itself is restored to its placement.
            If isUnity Then
                For Each e As Entity In dbos
                    e.TransformBy(mtx)
                Next
                CType(br, Entity).TransformBy(mtx)
            End If

            tr.Commit()
        End Using
        Return dbos
    End Function
    Public Sub CopyTxtProsTo(Of T As DBText)(attRef As T, txt As DBText, db As Database, Optional br As BlockReference = Nothing)
        txt.SetDatabaseDefaults()
        txt.SetPropertiesFrom(attRef)
        ' Text on layer 0 takes the block reference's layer when one is given.
        txt.Layer = If(attRef.Layer.eq("0") AndAlso br.IsNN, br.Layer, attRef.Layer)
        txt.TextString = attRef.TextString
        txt.Height = attRef.Height
        txt.VerticalMode = attRef.VerticalMode
        txt.HorizontalMode = attRef.HorizontalMode
        txt.Position = attRef.Position
        txt.Rotation = attRef.Rotation
        ' When db is Nothing the working database is used for realigning the justified text.
        txt.AdjustAlignment(If(db, HostApplicationServices.WorkingDatabase))
        ' The final shift lines up the text's middle center with the attribute's, whatever its
        ' justification.
        txt.TransformBy(Matrix3d.Displacement(txt.MiddleCenter.GetVectorTo(attRef.MiddleCenter)))
    End Sub
End Module
