' Entity helpers for adding new objects to a drawing, finding a representative point, reading or
' writing text, measuring text height and exploding. EditorExtensions.GetText reaches Textstring
' by ObjectId, which opens the entity in its own transaction and passes it to the Entity overload.
' ToDatabase either runs a transaction of its own and commits it, or works inside the caller's
' transaction, which the caller then commits. The objects Explode returns are not in any database.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Tao_Thep
Namespace Tao_Thep
    Public Module Ents
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToDatabase(ByVal d As DBObject, Optional ByVal tr As Transaction = Nothing, Optional ByVal btr As BlockTableRecord = Nothing) As ObjectId
            ' An object already in a database keeps its id and nothing is appended, so repeat
            ' calls return the same id.
            ToDatabase = d.ObjectId
            If ToDatabase <> ObjectId.Null Then Exit Function
            ' With neither argument given, a short transaction adds d to the working database's
            ' current space and commits at once; d must be an Entity.
            If tr Is Nothing AndAlso btr Is Nothing Then
                Dim db As Database = HostApplicationServices.WorkingDatabase
                Using newTr = db.TransactionManager.StartTransaction
                    Dim ps = TryCast(newTr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ToDatabase = ps.AppendEntity(TryCast(d, Entity))
                    newTr.AddNewlyCreatedDBObject(d, True)
                    newTr.Commit()
                End Using
            ElseIf btr Is Nothing Then
                ' With only a transaction, the entity goes into the current space of its own
                ' database, or of the working database when it has none, and the caller must
                ' commit tr.
                Dim db As Database = If(d.Database, HostApplicationServices.WorkingDatabase)
                btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ToDatabase = btr.AppendEntity(TryCast(d, Entity))
                tr.AddNewlyCreatedDBObject(d, True)
            Else
                ' With both given, the entity goes into btr under tr, and the caller commits.
                ToDatabase = btr.AppendEntity(TryCast(d, Entity))
                tr.AddNewlyCreatedDBObject(d, True)
            End If
        End Function
        <System.Runtime.CompilerServices.Extension()>
        Public Function BasePoint(ByVal ent As Entity) As Point3d
            Dim text = TryCast(ent, DBText)
            If text IsNot Nothing Then
                ' Justified text keeps its insertion point in AlignmentPoint, left-baseline text
                ' in Position. For example, middle-centered text returns its middle-center point.
                If text.VerticalMode <> TextVerticalMode.TextBase OrElse text.HorizontalMode <> TextHorizontalMode.TextLeft Then
                    Return text.AlignmentPoint
                Else
                    Return text.Position
                End If
            End If
            Dim b As BlockReference = Nothing
            Dim point As DBPoint = Nothing
            Dim mtext As MText = Nothing
            Dim attref As AttributeReference = Nothing
            Dim circl As Circle = Nothing
            Dim a As Arc = Nothing
            b = TryCast(ent, BlockReference)
            If b IsNot Nothing Then Return b.Position
            point = TryCast(ent, DBPoint)
            If point IsNot Nothing Then Return point.Position
            mtext = TryCast(ent, MText)
            If mtext IsNot Nothing Then Return mtext.Location
            attref = TryCast(ent, AttributeReference)
            If attref IsNot Nothing Then
                If attref.VerticalMode <> TextVerticalMode.TextBase OrElse attref.HorizontalMode <> TextHorizontalMode.TextLeft Then
                    Return attref.AlignmentPoint
                Else
                    Return attref.Position
                End If
            End If
            circl = TryCast(ent, Circle)
            If circl IsNot Nothing Then Return circl.Center
            a = TryCast(ent, Arc)
            If a IsNot Nothing Then Return a.Center
            ' Any other entity falls back to Coords.Center of its bounding box.
            Return Coords.Center(ent.Bounds.Value)
        End Function
        Function Textstring(ByVal id As ObjectId, Optional ByVal str As String = Nothing) As String
            Dim ent As Entity
            ' Opens the entity through the working database's transaction manager. A read returns
            ' before any commit, while a write commits the change.
            Using tr As Transaction = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If str Is Nothing Then
                    Return Ents.Textstring(ent)
                Else
                    Textstring(ent, str)
                    tr.Commit()
                End If
            End Using
            ' A write returns an empty string, as does a read of an entity without text.
            Return ""
        End Function
        <System.Runtime.CompilerServices.Extension()>
        Public Function Textstring(ByVal ent As Entity, Optional ByVal str As String = Nothing) As String
            ' Order matters: attribute references and definitions derive from DBText, so they are
            ' tested before it. A definition yields its Tag rather than its text, and MText yields
            ' Text, its contents without format codes.
            If str Is Nothing Then
                Dim attref1 As AttributeReference = TryCast(ent, AttributeReference)
                If attref1 IsNot Nothing Then Return attref1.TextString
                Dim tDef0 As AttributeDefinition = TryCast(ent, AttributeDefinition)
                If tDef0 IsNot Nothing Then Return tDef0.Tag
                Dim tMText As MText = TryCast(ent, MText)
                If tMText IsNot Nothing Then Return tMText.Text
                Dim tText = TryCast(ent, DBText)
                If tText IsNot Nothing Then Return tText.TextString
            Else
                Try
                    ' Errors are swallowed because the entity may already be open for write, in
                    ' which case UpgradeOpen fails.
                    ent.UpgradeOpen()
                Catch
                End Try
                ' Every matching cast is applied, so an attribute definition receives str as both
                ' Tag and TextString, and MText receives str as raw Contents, format codes
                ' included.
                Dim attref1 As AttributeReference = TryCast(ent, AttributeReference)
                If attref1 IsNot Nothing Then attref1.TextString = str
                Dim tDef0 As AttributeDefinition = TryCast(ent, AttributeDefinition)
                If tDef0 IsNot Nothing Then tDef0.Tag = str
                Dim tMText As MText = TryCast(ent, MText)
                If tMText IsNot Nothing Then tMText.Contents = str
                Dim tText = TryCast(ent, DBText)
                If tText IsNot Nothing Then tText.TextString = str
            End If
            Return ""
        End Function
        <System.Runtime.CompilerServices.Extension()>
        Public Function TextHeight(ByVal e As Entity, Optional ByVal value As Double = 0) As Double
            ' The value is chosen in order: the value passed in, then the height of the bounding
            ' box, then the text object's own Height. A DBText of height 2.5 returns 2.5 whatever
            ' its extents, and Nothing returns value unchanged.
            TextHeight = value
            If e IsNot Nothing Then If e.Bounds.HasValue Then TextHeight = e.Bounds.Value.MaxPoint.Y - e.Bounds.Value.MinPoint.Y

            Dim tText = TryCast(e, DBText)
            If tText IsNot Nothing Then
                TextHeight = tText.Height
            Else
                Dim tMtext = TryCast(e, MText)
                If tMtext IsNot Nothing Then
                    TextHeight = tMtext.Height
                Else
                    Dim tDef0 = TryCast(e, AttributeDefinition)
                    If tDef0 IsNot Nothing Then
                        TextHeight = tDef0.Height
                    Else
                        Dim attref1 = TryCast(e, AttributeReference)
                        If attref1 IsNot Nothing Then
                            TextHeight = attref1.Height
                        End If
                    End If
                End If
            End If
        End Function
        <System.Runtime.CompilerServices.Extension()>
        Public Function Explode(ByVal e As Entity) As DBObjectCollection
            Dim col As New DBObjectCollection
            Try
                ' Lines, arcs, circles, ellipses and single-line text are copied rather than
                ' exploded, so for them the collection holds one clone.
                If TypeOf e Is Line OrElse TypeOf e Is Arc OrElse TypeOf e Is Circle OrElse TypeOf e Is Ellipse OrElse TypeOf e Is DBText Then
                    col.Add(TryCast(e.Clone(), DBObject))
                Else
                    e.Explode(col)
                End If
            Catch ex As System.Exception
                ' If exploding fails, a clone stands in, so callers get a collection holding a
                ' copy of e instead of an exception. Neither the clones nor the exploded parts are
                ' added to a database.
                col.Add(TryCast(e.Clone(), DBObject))
            End Try
            Return col
        End Function
    End Module
End Namespace
