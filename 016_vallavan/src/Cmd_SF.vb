Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Text.RegularExpressions

''' <summary>
''' Command SF_VALLAVAN: picks a field text, shows temporary boxes around it and its source objects,
''' waits for input, then removes them.
''' </summary>
Public Class Cmd_SF

    <CommandMethod("SF_VALLAVAN")>
    Public Sub Execute()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' ── Bước 1: Pick 1 đối tượng TEXT/MTEXT có field trước ──
        Dim pe As New PromptEntityOptions(vbLf & "Chon TEXT/MTEXT co field: ")
        pe.SetRejectMessage(vbLf & "Vui long chon TEXT, MTEXT hoac ATTRIB.")
        ' False means derived classes are accepted as well.
        pe.AddAllowedClass(GetType(DBText), False)
        pe.AddAllowedClass(GetType(MText), False)
        pe.AddAllowedClass(GetType(AttributeReference), False)

        Dim per As PromptEntityResult = ed.GetEntity(pe)
        If per.Status <> PromptStatus.OK Then Return

        ' ── Bước 2: Đọc field, thu thập ObjId tham chiếu ──
        Dim sourceIds As List(Of ObjectId)
        Dim pivotExtents As Extents3d

        ' Only ids and extents leave this transaction. The drawing step opens its own.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ent As Entity = TryCast(tr.GetObject(per.ObjectId, OpenMode.ForRead), Entity)
            If ent Is Nothing Then
                tr.Commit()
                Return
            End If

            ' Thu hồi các ObjId đã được tham chiếu qua trường Field
            sourceIds = GetFieldSourceObjects(ent, tr)

            If sourceIds.Count = 0 Then
                ed.WriteMessage(vbLf & "Khong tim thay doi tuong nguon cua field.")
                tr.Commit()
                Return
            End If

            ' Lấy Extents của đối tượng chính (text/attribute/mtext được chọn)
            Try
                pivotExtents = ent.GeometricExtents
            Catch
                ' This degenerate extent yields no pivot box, but link lines still start from the
                ' picked point.
                pivotExtents = New Extents3d(per.PickedPoint, per.PickedPoint)
            End Try

            tr.Commit()
        End Using

        ' ── Bước 3: Tạo bounding box quanh đối tượng chính và các đối tượng nguồn ──
        Dim tm As Autodesk.AutoCAD.GraphicsInterface.TransientManager = Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager
        Dim tc As New IntegerCollection()
        ' Transients are shown in viewport 0 only.
        tc.Add(0)

        ' Every transient must be listed here. The Finally block erases only what this list holds,
        ' and anything missed would stay on screen.
        Dim transientEnts As New List(Of Entity)

        Try
            ' Bounding box cho đối tượng chính (màu xanh lá - 3)
            Dim pivotBox As Entity = MakeBoundingBox(pivotExtents, 3)
            If pivotBox IsNot Nothing Then
                tm.AddTransient(pivotBox, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectTopmost, 128, tc)
                transientEnts.Add(pivotBox)
            End If

            ' Bounding box cho từng đối tượng nguồn (màu đỏ - 1) + đường nối tâm (màu vàng - 2)
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each srcId As ObjectId In sourceIds
                    If srcId.IsNull OrElse Not srcId.IsValid Then Continue For
                    ' A source that is erased or has no extents is skipped without stopping the
                    ' others.
                    Try
                        Dim srcEnt As Entity = TryCast(tr.GetObject(srcId, OpenMode.ForRead), Entity)
                        If srcEnt Is Nothing Then Continue For

                        Dim srcExtents As Extents3d = srcEnt.GeometricExtents

                        ' Bounding box đối tượng nguồn
                        Dim srcBox As Entity = MakeBoundingBox(srcExtents, 1)
                        If srcBox IsNot Nothing Then
                            tm.AddTransient(srcBox, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectTopmost, 128, tc)
                            transientEnts.Add(srcBox)
                        End If

                        ' Đường nối tâm của 2 khung (màu vàng)
                        Dim pivotCenter As Point3d = MidPoint(pivotExtents.MinPoint, pivotExtents.MaxPoint)
                        Dim sourceCenter As Point3d = MidPoint(srcExtents.MinPoint, srcExtents.MaxPoint)
                        Dim link As New Line(pivotCenter, sourceCenter)
                        link.ColorIndex = 2
                        tm.AddTransient(link, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.DirectTopmost, 128, tc)
                        transientEnts.Add(link)

                    Catch
                    End Try
                Next
                tr.Commit()
            End Using

            ' Cập nhật màn hình để hiển thị
            Application.UpdateScreen()

            ' Dừng lại: chỉ trả lại lệnh khi nhấn Enter hoặc right-click/Esc
            Dim pso As New PromptStringOptions(vbLf & "Nhan Enter de thoat...")
            pso.AllowSpaces = True
            ' The result is ignored. Enter, Esc or any other reply ends the wait.
            ed.GetString(pso)

        Finally
            ' ── Xóa transient entities ──
            For Each te In transientEnts
                ' The transient is erased before it is disposed. These entities were never added
                ' to a database, so disposing them is up to this code.
                tm.EraseTransient(te, tc)
                te.Dispose()
            Next
            Application.UpdateScreen()
        End Try
    End Sub

    ''' <summary>
    ''' Đọc trường field liên kết của đối tượng text và thu hồi các ObjId tham chiếu
    ''' </summary>
    Private Function GetFieldSourceObjects(ent As Entity, tr As Transaction) As List(Of ObjectId)
        ' Never returns Nothing. Any failure yields an empty list.
        Dim result As New List(Of ObjectId)

        ' Xác định tên thuộc tính field theo loại đối tượng
        Dim fieldName As String = Nothing
        ' The property name given to GetField is the same for all supported text types.
        If TypeOf ent Is DBText OrElse TypeOf ent Is AttributeReference OrElse TypeOf ent Is MText Then
            fieldName = "TEXT"
        End If

        If fieldName Is Nothing Then Return result

        ' Lấy ObjectId của trường Field
        Dim fieldId As ObjectId
        Try
            ' Throws when the property holds no field, which leads to the empty list.
            fieldId = ent.GetField(fieldName)
        Catch
            Return result
        End Try

        If fieldId.IsNull OrElse Not fieldId.IsValid Then Return result

        ' Đọc Field object
        Try
            Dim fld As Field = TryCast(tr.GetObject(fieldId, OpenMode.ForRead), Field)
            If fld Is Nothing Then Return result

            ' Markers keep the object references in the code, so "_ObjId 123456" captures 123456.
            Dim fieldCode As String = fld.GetFieldCode(FieldCodeFlags.AddMarkers)
            If String.IsNullOrEmpty(fieldCode) Then Return result

            ' Tìm kiếm các khai báo _ObjId trong field code bằng Regex
            For Each m As Match In Regex.Matches(fieldCode, "_ObjId\s+(\d+)")
                Dim rawId As Long
                ' TryParse rejects digit runs that overflow Long instead of throwing.
                If Long.TryParse(m.Groups(1).Value, rawId) Then
                    Try
                        ' Hỗ trợ mã 64-bit
                        Dim objId As New ObjectId(New IntPtr(rawId))
                        If objId.IsValid AndAlso Not objId.IsNull AndAlso Not result.Contains(objId) Then
                            result.Add(objId)
                        End If
                    Catch
                    End Try
                End If
            Next
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Tạo Polyline bounding box nhận vào Extents3d
    ''' </summary>
    Private Function MakeBoundingBox(ext As Extents3d, colorIdx As Integer) As Entity
        ' Builds the box at Z = 0 from the XY of the extents. Returns Nothing when min and max
        ' coincide or construction fails.
        Try
            Dim mn As Point3d = ext.MinPoint
            Dim mx As Point3d = ext.MaxPoint

            If mn.DistanceTo(mx) < 1.0E-09 Then Return Nothing

            Dim pl As New Polyline()
            pl.AddVertexAt(0, New Point2d(mn.X, mn.Y), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(mx.X, mn.Y), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(mx.X, mx.Y), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(mn.X, mx.Y), 0, 0, 0)
            ' Closing draws the fourth side.
            pl.Closed = True
            pl.ColorIndex = colorIdx

            Return pl
        Catch
            Return Nothing
        End Try
    End Function

    Private Shared Function MidPoint(a As Point3d, b As Point3d) As Point3d
        Return New Point3d((a.X + b.X) / 2, (a.Y + b.Y) / 2, (a.Z + b.Z) / 2)
    End Function

End Class
