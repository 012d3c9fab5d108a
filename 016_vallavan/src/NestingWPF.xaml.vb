' Provides the code-behind for a WPF panel hosted in AutoCAD. The panel can start nesting, link a
' listed part to its place on a cut sheet, clear those links and start a find command. The nest
' and find buttons only queue command-line strings on the active document, so the real work
' happens later in the registered commands. The grid double-click and the clear button edit the
' drawing directly, under a document lock and inside one transaction. They share the layer
' SC_NestLink: every entity on that layer in the current space counts as a link marker and is
' erased before new markers are drawn or when clear is pressed.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class NestingWPF
    Inherits UserControl

    ''' <summary>
    ''' One grid row. Double-click uses HandleValue to find the original entity and
    ''' CutSheetCX/CutSheetCY as the far end of the link. A handle of 0 means there is no entity,
    ''' and a centre of (0,0) means no link is drawn.
    ''' </summary>
    Public Class DisplayItem
        Public Property Id As Integer
        Public Property SizeText As String
        Public Property TypeText As String
        Public Property SheetNo As String

        ' Handle của chi tiết (dạng số nguyên dài) để liên kết với điểm bài trí
        Public Property HandleValue As Long

        ' Tọa độ tâm tấm vật liệu cắt (CutSheetCX, CutSheetCY)
        Public Property CutSheetCX As Double
        Public Property CutSheetCY As Double
    End Class


    '.....................................................Định dạng Bài trí chi tiết......................................................
    Private Sub btnNest_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim sheetW As Double = 2440.0
            Dim sheetH As Double = 1220.0
            Dim kerf As Double = 2.0
            ' TryParse writes 0 into its target when it fails, so the default is restored
            ' explicitly; empty or non-numeric text falls back to 2440, 1220 and 2.
            If Not Double.TryParse(tbSheetW.Text, sheetW) Then sheetW = 2440.0
            If Not Double.TryParse(tbSheetH.Text, sheetH) Then sheetH = 1220.0
            If Not Double.TryParse(tbKerf.Text, kerf) Then kerf = 2.0
            ' IsChecked is nullable, and in the If below a comparison with Nothing counts as
            ' false, so both unchecked and indeterminate send 0.
            Dim allowFlip As Boolean? = cbAllowFlip.IsChecked
            Dim allowRot As Boolean? = cbAllowRotate.IsChecked
            ' Gọi lệnh AutoCAD
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Exit Sub

            ' Parameters reach the command as space-separated tokens, and the trailing space ends
            ' the last one. With the defaults and only flip checked, the string is
            ' _NEST_VK_VALLAVAN 2440 1220 2 1 0 followed by a space.
            doc.SendStringToExecute(
                $"_NEST_VK_VALLAVAN {sheetW} {sheetH} {kerf} {If(allowFlip = True, 1, 0)} {If(allowRot = True, 1, 0)} ",
                False, False, False)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tbResult.Text = "Lỗi: " & ex.Message
        End Try
    End Sub


    ''' <summary>
    ''' Double click: zoom đến chi tiết GỐC đang được chọn trong DataGrid và chọn chi tiết đó
    ''' </summary>
    Private Sub dgPanels_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            Dim selectedItem As DisplayItem = TryCast(dgPanels.SelectedItem, DisplayItem)
            ' A row without a stored handle has nothing to zoom to, so the handler does nothing.
            If selectedItem Is Nothing OrElse selectedItem.HandleValue = 0 Then Return
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            ' The lock is needed because this runs from a UI event rather than a command, and the
            ' block writes to the database.
            Using doc.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    ' Opened for write because old link entities are erased here and new ones
                    ' appended to the current space.
                    Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                    Dim handle As New Handle(selectedItem.HandleValue)
                    Dim objId As ObjectId
                    ' A handle that no longer resolves, such as that of an erased part, skips all
                    ' drawing and zooming, but the transaction is still committed.
                    If db.TryGetObjectId(handle, objId) Then
                        Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                        If ent IsNot Nothing Then
                            Try
                                ' Tâm chi tiết gốc
                                Dim gExt As Extents3d = ent.GeometricExtents
                                Dim detailCenter As New Point3d(
                                    (gExt.MinPoint.X + gExt.MaxPoint.X) / 2.0,
                                    (gExt.MinPoint.Y + gExt.MaxPoint.Y) / 2.0, 0)
                                ' Tâm tấm vật liệu (điểm cắt)
                                Dim cutSheetCenter As New Point3d(selectedItem.CutSheetCX, selectedItem.CutSheetCY, 0)
                                ' --- Tạo đường nối giữa chi tiết gốc và tấm cắt ---
                                Mat_Bang_Dam.ScaffoldHelper.EnsureLayer("SC_NestLink", 6)
                                ' Xóa đường nối cũ nếu có
                                Dim toDelete As New List(Of ObjectId)
                                ' Matches are collected first and erased in a second pass, so the
                                ' space is not changed while it is being enumerated; after each
                                ' double-click only the newest link remains.
                                For Each idEnt As ObjectId In btr
                                    Dim linkEnt As Entity = TryCast(tr.GetObject(idEnt, OpenMode.ForRead), Entity)
                                    If linkEnt IsNot Nothing AndAlso linkEnt.Layer = "SC_NestLink" Then toDelete.Add(idEnt)
                                Next
                                For Each idDel As ObjectId In toDelete
                                    Dim delObj As DBObject = tr.GetObject(idDel, OpenMode.ForWrite)
                                    delObj.Erase()
                                Next

                                ' Vẽ đường nối
                                If selectedItem.CutSheetCX <> 0 OrElse selectedItem.CutSheetCY <> 0 Then
                                    ' A sheet centre of exactly (0,0) is taken as unset, so no
                                    ' line or circles are drawn, though the zoom below still spans
                                    ' to that point.
                                    Dim ln As Line = New Line(detailCenter, cutSheetCenter)
                                    ln.ColorIndex = 6
                                    ln.Layer = "SC_NestLink"
                                    ln.LinetypeScale = 5.0
                                    btr.AppendEntity(ln)
                                    tr.AddNewlyCreatedDBObject(ln, True)
                                    ' Vẽ vòng tròn đánh dấu ở 2 đầu
                                    Dim dotR As Double = Math.Max(gExt.MaxPoint.X - gExt.MinPoint.X,
                                                                   gExt.MaxPoint.Y - gExt.MinPoint.Y) * 0.3
                                    ' Both circles use a radius of 30% of the part's larger
                                    ' extent; for example, a 600 by 400 part gives 180.
                                    Dim crcDetail As New Circle(detailCenter, Vector3d.ZAxis, dotR)
                                    crcDetail.ColorIndex = 6
                                    crcDetail.Layer = "SC_NestLink"
                                    btr.AppendEntity(crcDetail)
                                    tr.AddNewlyCreatedDBObject(crcDetail, True)
                                    Dim crcCut As New Circle(cutSheetCenter, Vector3d.ZAxis, dotR)
                                    crcCut.ColorIndex = 6
                                    crcCut.Layer = "SC_NestLink"
                                    btr.AppendEntity(crcCut)
                                    tr.AddNewlyCreatedDBObject(crcCut, True)
                                End If
                                ' Zoom đến cả 2 điểm, mở rộng thêm để thấy đường nối
                                Dim minX As Double = Math.Min(detailCenter.X, cutSheetCenter.X)
                                Dim maxX As Double = Math.Max(detailCenter.X, cutSheetCenter.X)
                                Dim minY As Double = Math.Min(detailCenter.Y, cutSheetCenter.Y)
                                Dim maxY As Double = Math.Max(detailCenter.Y, cutSheetCenter.Y)
                                ' Margin: 15% khoảng cách + tối thiểu 500mm (đủ thấy đường nối)
                                Dim padX As Double = (maxX - minX) * 0.15 + 500.0
                                Dim padY As Double = (maxY - minY) * 0.15 + 500.0
                                Dim zoomCenter As New Point2d((minX + maxX) / 2.0, (minY + maxY) / 2.0)
                                Dim zoomW As Double = maxX - minX + padX * 2.0
                                Dim zoomH As Double = maxY - minY + padY * 2.0
                                ' Đảm bảo kích thước tối thiểu (khi 2 điểm gần nhau)
                                If zoomW < 1000.0 Then zoomW = 5000.0
                                If zoomH < 1000.0 Then zoomH = 5000.0
                                ' The new ViewTableRecord carries only centre, width and height,
                                ' and SetCurrentView applies it to the current viewport.
                                Dim view = New ViewTableRecord()
                                view.CenterPoint = zoomCenter
                                view.Width = zoomW
                                view.Height = zoomH
                                ed.SetCurrentView(view)
                                ' Leaves the original part as the implied (pickfirst) selection,
                                ' so the next command acts on it.
                                ed.SetImpliedSelection(New ObjectId() {objId})
                            Catch
                            End Try
                        End If
                    End If
                    ' Committed even when the inner Try swallowed an error, so any erasures or
                    ' additions made before the error are kept.
                    tr.Commit()
                End Using
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Nút xóa đường nối trong bản vẽ
    ''' </summary>
    Private Sub btnClearLink_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            Using doc.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    ' Same layer-based cleanup as the double-click handler: it removes every
                    ' SC_NestLink entity in the current space, whichever part it belongs to.
                    Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                    Dim toDelete As New List(Of ObjectId)
                    For Each idEnt As ObjectId In btr
                        Dim linkEnt As Entity = TryCast(tr.GetObject(idEnt, OpenMode.ForRead), Entity)
                        If linkEnt IsNot Nothing AndAlso linkEnt.Layer = "SC_NestLink" Then toDelete.Add(idEnt)
                    Next
                    For Each idDel As ObjectId In toDelete
                        Dim delObj As DBObject = tr.GetObject(idDel, OpenMode.ForWrite)
                        delObj.Erase()
                    Next
                    tr.Commit()
                End Using
            End Using
            ' Regen runs after the transaction is committed and disposed, so the display drops the
            ' erased entities.
            ed.Regen()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Highlight vật liệu rỗng chứa chi tiết (luôn gửi command)
    ''' </summary>
    Private Sub btnFindPanel_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            ' Only queues the command; no grid data is passed, so the command alone decides which
            ' panel is highlighted.
            If doc Is Nothing Then Return
            ' Luôn gửi command
            doc.SendStringToExecute("_NEST_FIND_VALLAVAN ", False, False, False)

        Catch
        End Try
    End Sub

End Class
