' Shows where a selected text's field takes its data from, using temporary graphics that are never
' added to the drawing. When exactly one single-line text, MText or attribute reference is
' selected, OnSelectionChanged reads the object ids named in its field code. It draws a green box
' around the text, a red box around each source object that resolves, and a yellow line from the
' text's center to each source's center. Every transient is kept in _transients so the next call,
' whatever the new selection, erases and disposes them first. All drawing and erasing use the same
' viewport collection, _vpNums.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Module AutoSF

    ''' <summary>
    ''' Holds each transient currently drawn; the module disposes these entities itself because they
    ''' never belong to a database.
    ''' </summary>
    Private _transients As New List(Of Entity)
    ''' <summary>
    ''' Viewport numbers passed to every AddTransient and EraseTransient call. It is filled with 0
    ''' on first use, and erasing uses the same collection that was used for adding.
    ''' </summary>
    Private _vpNums As New IntegerCollection()

    Friend Sub OnSelectionChanged(ByVal doc As Document, ByVal psr As PromptSelectionResult)

        If _vpNums.Count = 0 Then _vpNums.Add(0)

        ' Old graphics are cleared before any check, so an empty, cancelled or multi-object
        ' selection still removes the previous highlight.
        ClearTransients()

        If psr Is Nothing OrElse psr.Status <> PromptStatus.OK Then Exit Sub
        If psr.Value Is Nothing Then Exit Sub

        Dim ids() As ObjectId = psr.Value.GetObjectIds()
        If ids.Length <> 1 Then Exit Sub

        Dim db As Database = doc.Database
        Dim tm As TransientManager = TransientManager.CurrentTransientManager

        Try
            Using doc.LockDocument()
                Using txn As Transaction = db.TransactionManager.StartTransaction()

                    Dim ent As Entity = TryCast(txn.GetObject(ids(0), OpenMode.ForRead), Entity)
                    If ent Is Nothing OrElse
                       (Not TypeOf ent Is DBText AndAlso
                        Not TypeOf ent Is MText AndAlso
                        Not TypeOf ent Is AttributeReference) Then
                        ' Each early exit commits the transaction before leaving; nothing in the
                        ' drawing was changed.
                        txn.Commit() : Exit Sub
                    End If

                    Dim srcIds As List(Of ObjectId) = GetFieldSources(ent, txn)
                    If srcIds.Count = 0 Then txn.Commit() : Exit Sub

                    Dim entExt As Extents3d
                    Try
                        ' GeometricExtents can throw, and then nothing is drawn for this
                        ' selection.
                        entExt = ent.GeometricExtents
                    Catch
                        txn.Commit() : Exit Sub
                    End Try

                    Dim entBBox As Entity = MkBBox(entExt, 3)
                    If entBBox IsNot Nothing Then
                        tm.AddTransient(entBBox,
                        TransientDrawingMode.Main,
                        128,
                        _vpNums)
                        _transients.Add(entBBox)
                    End If

                    ' The reference lines start at the midpoint of the text's extents, which is
                    ' the center of its box.
                    Dim entCtr As Point3d = MidPt(entExt.MinPoint,
                                                  entExt.MaxPoint)

                    For Each srcId As ObjectId In srcIds
                        If srcId.IsNull OrElse Not srcId.IsValid Then Continue For
                        ' Errors for one source are swallowed so the remaining sources are still
                        ' drawn; a box already added stays in _transients and is erased on the
                        ' next call.
                        Try
                            Dim src As Entity = TryCast(txn.GetObject(srcId, OpenMode.ForRead),
                            Entity)
                            If src Is Nothing Then Continue For

                            Dim sExt As Extents3d = src.GeometricExtents
                            Dim sBBox As Entity = MkBBox(sExt, 1)
                            If sBBox IsNot Nothing Then
                                tm.AddTransient(sBBox,
                                TransientDrawingMode.Main,
                                128,
                                _vpNums)
                                _transients.Add(sBBox)
                            End If

                            Dim refLine As New Line(entCtr, MidPt(sExt.MinPoint,
                                                                sExt.MaxPoint))

                            refLine.ColorIndex = 2
                            tm.AddTransient(refLine,
                            TransientDrawingMode.Main,
                            128,
                            _vpNums)
                            _transients.Add(refLine)

                        Catch
                        End Try
                    Next

                    txn.Commit()
                End Using
            End Using

        Catch
        End Try

        ' UpdateScreen makes the new transients appear without waiting for the next redraw.
        Application.UpdateScreen()
    End Sub

    Private Sub ClearTransients()
        If _transients.Count = 0 Then Exit Sub
        Dim tm As TransientManager = TransientManager.CurrentTransientManager
        For Each t As Entity In _transients
            Try
                ' Erase and dispose are wrapped per entity so one failure does not stop the
                ' others, and the list is emptied afterward in every case.
                tm.EraseTransient(t, _vpNums)
                t.Dispose()
            Catch
            End Try
        Next
        _transients.Clear()
        Try : Application.UpdateScreen() : Catch : End Try
    End Sub


    ''' <summary>
    ''' Returns the distinct valid object ids referenced by the entity's "TEXT" field. The list is
    ''' empty when the entity is not text, has no such field, or the field cannot be read.
    ''' </summary>
    Private Function GetFieldSources(ByVal ent As Entity,
                                 ByVal tr As Transaction) As List(Of ObjectId)
        Dim result As New List(Of ObjectId)
        Dim propName As String = Nothing
        If TypeOf ent Is DBText OrElse
       TypeOf ent Is AttributeReference OrElse
       TypeOf ent Is MText Then
            propName = "TEXT"
        End If
        If propName Is Nothing Then Return result
        Dim fieldId As ObjectId
        Try
            fieldId = ent.GetField(propName)
        Catch
            Return result
        End Try
        If fieldId.IsNull OrElse Not fieldId.IsValid Then Return result

        Try
            Dim fld As Field = TryCast(
            tr.GetObject(fieldId, OpenMode.ForRead), Field)
            If fld Is Nothing Then Return result

            Dim fieldCode As String = fld.GetFieldCode(
                                    FieldCodeFlags.FieldCode)
            If Not String.IsNullOrEmpty(fieldCode) Then
                ' Each _ObjId followed by a decimal number is read as the raw value of an
                ' ObjectId: the number becomes an IntPtr, and the id is kept only if it is valid,
                ' not null and not yet listed.
                For Each m As System.Text.RegularExpressions.Match In _
              System.Text.RegularExpressions.Regex.Matches(
              fieldCode, "_ObjId\s+(\d+)")
                    Dim hvalue As Long
                    If Long.TryParse(m.Groups(1).Value, hvalue) Then
                        Try
                            Dim srcId As New ObjectId(
                                            New IntPtr(hvalue))
                            If srcId.IsValid AndAlso
                           Not srcId.IsNull AndAlso
                           Not result.Contains(srcId) Then
                                result.Add(srcId)
                            End If
                        Catch
                        End Try
                    End If
                Next
            End If
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Builds a closed four-vertex polyline from the extents' minimum and maximum X and Y, ignoring
    ''' Z, in the given color index. It returns Nothing when the two corners lie within 1e-9 of each
    ''' other or construction fails.
    ''' </summary>
    Private Function MkBBox(ByVal ext As Extents3d,
                        ByVal colorIdx As Integer) As Entity
        Try
            Dim mn As Point3d = ext.MinPoint
            Dim mx As Point3d = ext.MaxPoint
            If mn.DistanceTo(mx) < 1.0E-09# Then Return Nothing

            Dim pl As New Autodesk.AutoCAD.DatabaseServices.Polyline()
            pl.AddVertexAt(0, New Point2d(mn.X, mn.Y), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(mx.X, mn.Y), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(mx.X, mx.Y), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(mn.X, mx.Y), 0, 0, 0)
            pl.Closed = True
            pl.ColorIndex = colorIdx
            Return pl
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Averages the two points component by component, so (0,0,0) and (4,2,0) give (2,1,0).
    ''' </summary>
    Private Function MidPt(ByVal a As Point3d,
                       ByVal b As Point3d) As Point3d
        Return New Point3d(
            (a.X + b.X) / 2.0#,
            (a.Y + b.Y) / 2.0#,
            (a.Z + b.Z) / 2.0#)
    End Function

End Module
