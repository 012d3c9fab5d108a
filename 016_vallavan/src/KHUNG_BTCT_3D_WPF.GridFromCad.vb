' Imports the axis grid from the active AutoCAD drawing into the frame model held in _grid. The
' window hides while the user first picks sample lines to learn their layers, then selects the
' grid on those layers; each Line's endpoints and each lightweight Polyline's first and last
' vertex are read in transactions. The handler shifts coordinates so the smallest drawing X and Y
' become zero, swaps drawing Y into model X and drawing X into model Y, classifies each segment as
' X or Y type, and merges equal positions into ordered axes before rebuilding members and the 3D
' view. LineIntersect2D is a standalone helper returning the crossing point of two 2D segments.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports ExcelDataReader
Imports System.Data


Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    ' ── #1 : Lấy lưới trục từ CAD ────────────────────────────────
    ' ── Giao điểm 2D của 2 đoạn thẳng ──────────────────────────
    ' Trả True nếu có giao điểm; px/py = tọa độ giao
    ' checkBounds=True: kiểm tra giao điểm nằm trong đoạn [-tol, 1+tol]
    Private Function LineIntersect2D(
            x1 As Double, y1 As Double, x2 As Double, y2 As Double,
            x3 As Double, y3 As Double, x4 As Double, y4 As Double,
            ByRef px As Double, ByRef py As Double,
            Optional checkBounds As Boolean = False,
            Optional tol As Double = 0.05) As Boolean
        ' d12 and d34 are the segment directions; denom is their 2D cross product, zero when the
        ' lines are parallel or either segment has zero length.
        Dim dx12 = x2 - x1, dy12 = y2 - y1
        Dim dx34 = x4 - x3, dy34 = y4 - y3
        Dim denom = dx12 * dy34 - dy12 * dx34
        ' The parallel test is absolute, in squared drawing units, so it does not scale with
        ' segment length; on this early False px and py are left untouched.
        If Math.Abs(denom) < 0.001 Then Return False
        ' t and s solve P1 + t·d12 = P3 + s·d34 by cross products. Example: (0,0)-(10,0) against
        ' (5,-5)-(5,5) gives denom 100, t 0.5, s 0.5, so the point is (5,0).
        Dim t = ((x3 - x1) * dy34 - (y3 - y1) * dx34) / denom
        Dim s = ((x3 - x1) * dy12 - (y3 - y1) * dx12) / denom
        px = x1 + t * dx12 : py = y1 + t * dy12
        ' px and py are already set here, so they hold the crossing even when the bounds test
        ' fails. tol is a fraction of segment length, not a distance: with 0.05 a crossing up to
        ' 5% past either end still counts.
        If checkBounds Then
            Return t >= -tol AndAlso t <= 1 + tol AndAlso
                   s >= -tol AndAlso s <= 1 + tol
        End If
        Return True
    End Function

    Private Sub btn_GetGridFromCAD_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Runs before the document check and before either prompt, so it is called even when the
        ' user cancels or no drawing is open.
        PushUndo()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim ed = doc.Editor : Dim db = doc.Database

        ' Every exit path after this point calls Me.Show before returning, so the window never
        ' stays hidden.
        Me.Hide()

        ' Bước 1: Chọn line/pline mẫu để lấy layer (ẩn form)
        Dim selectedLayers As New HashSet(Of String)
        Try
            Using doc.LockDocument()
                ' The *LINE wildcard also admits other entity types whose names end in LINE; only
                ' their layers are collected here.
                Dim filter = New SelectionFilter(New TypedValue() {
                    New TypedValue(DxfCode.Start, "*LINE")})
                Dim pso = New PromptSelectionOptions()
                pso.MessageForAdding = vbLf & "Chọn line/pline mẫu để lấy layer lưới trục, Enter để kết thúc: "
                pso.MessageForRemoval = vbLf & "Bỏ chọn: "
                Dim psr = ed.GetSelection(pso, filter)
                If psr.Status <> PromptStatus.OK Then
                    Me.Show() : Return
                End If
                Using tr = db.TransactionManager.StartTransaction()
                    For Each sid In psr.Value.GetObjectIds()
                        Dim ent = TryCast(tr.GetObject(sid, OpenMode.ForRead), Entity)
                        ' The HashSet keeps each layer once, however many sample lines share it.
                        If ent IsNot Nothing Then selectedLayers.Add(ent.Layer)
                    Next
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            Me.Show()
            System.Windows.MessageBox.Show("Lỗi khi chọn đối tượng: " & ex.Message, "Lỗi",
                           System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            Return
        End Try

        If selectedLayers.Count = 0 Then
            Me.Show() : Return
        End If

        ' Tạo filter AND/OR theo số lượng lớp
        Dim filterList As New List(Of TypedValue)
        Dim layerDisplay = String.Join(", ", selectedLayers)
        ' DXF code -4 marks conditional operators: several layers become an OR of (type AND layer)
        ' groups, while one layer needs no operators because consecutive filter entries are
        ' already ANDed.
        If selectedLayers.Count > 1 Then
            filterList.Add(New TypedValue(-4, "<OR"))
            For Each lyr In selectedLayers
                filterList.Add(New TypedValue(-4, "<AND"))
                filterList.Add(New TypedValue(DxfCode.Start, "*LINE"))
                filterList.Add(New TypedValue(DxfCode.LayerName, lyr))
                filterList.Add(New TypedValue(-4, "AND>"))
            Next
            filterList.Add(New TypedValue(-4, "OR>"))
        Else
            filterList.Add(New TypedValue(DxfCode.Start, "*LINE"))
            filterList.Add(New TypedValue(DxfCode.LayerName, selectedLayers.First()))
        End If

        Dim filter2 = New SelectionFilter(filterList.ToArray())

        Dim allX1 As New List(Of Double), allY1 As New List(Of Double)
        Dim allX2 As New List(Of Double), allY2 As New List(Of Double)

        Try
            Using doc.LockDocument()
                Dim pso2 = New PromptSelectionOptions()
                pso2.MessageForAdding = vbLf & "Quét vùng lưới trục (lớp: " & layerDisplay & "): "
                pso2.MessageForRemoval = vbLf & "Bỏ chọn: "
                Dim psr2 = ed.GetSelection(pso2, filter2)
                If psr2.Status <> PromptStatus.OK Then
                    Me.Show() : Return
                End If

                Using tr = db.TransactionManager.StartTransaction()
                    For Each sid In psr2.Value.GetObjectIds()
                        Dim ent = TryCast(tr.GetObject(sid, OpenMode.ForRead), Entity)
                        ' Only Line and lightweight Polyline are read; other *LINE types that pass
                        ' the filter are skipped without notice.
                        If TypeOf ent Is Line Then
                            Dim ln = DirectCast(ent, Line)
                            allX1.Add(ln.StartPoint.X) : allY1.Add(ln.StartPoint.Y)
                            allX2.Add(ln.EndPoint.X) : allY2.Add(ln.EndPoint.Y)
                        ElseIf TypeOf ent Is Polyline Then
                            Dim pl = DirectCast(ent, Polyline)
                            ' A polyline is reduced to the straight chord between its first and
                            ' last vertex, so intermediate bends are ignored; single-vertex
                            ' polylines are dropped.
                            If pl.NumberOfVertices >= 2 Then
                                Dim p0 = pl.GetPoint3dAt(0)
                                Dim p1 = pl.GetPoint3dAt(pl.NumberOfVertices - 1)
                                allX1.Add(p0.X) : allY1.Add(p0.Y)
                                allX2.Add(p1.X) : allY2.Add(p1.Y)
                            End If
                        End If
                    Next
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            Me.Show()
            System.Windows.MessageBox.Show("Lỗi khi đọc dữ liệu: " & ex.Message, "Lỗi",
                           System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            Return
        End Try

        Me.Show()
        ' Also empty when the selection held only skipped entity types.
        If allX1.Count = 0 Then
            System.Windows.MessageBox.Show("Không tìm thấy line/pline trên lớp '" & layerDisplay & "'.",
                           "Thông báo", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            Return
        End If

        ' Y nhỏ nhất của mọi đầu mút → gốc Y=0; X nhỏ nhất của mọi đầu mút → gốc X=0
        Dim allY As New List(Of Double)
        Dim allXsp As New List(Of Double)   ' giá trị X của mọi đầu mút
        For i = 0 To allX1.Count - 1
            allY.Add(allY1(i)) : allY.Add(allY2(i))   ' luôn đưa cả 2 đầu mút
            allXsp.Add(allX1(i)) : allXsp.Add(allX2(i))
        Next
        ' Both endpoints feed the minima, so every shifted coordinate below is zero or positive.
        Dim minY = allY.Min()   ' gốc lưới trục Y
        Dim minX = allXsp.Min() ' gốc lưới trục X

        Dim lines As New List(Of KHUNG_BTCT_3D.GridLine)
        For i = 0 To allX1.Count - 1
            ' Example: with minX 1000 and minY 5000, a line from (1000.4, 5000) to (1000.4, 12000)
            ' gives X1 0, Y1 0, X2 7000, Y2 0 after rounding.
            Dim gl As New KHUNG_BTCT_3D.GridLine() With {
                .Id = "GL_" & i,
                .X1 = Math.Round(allY1(i) - minY),  ' y1 thực → X1
                .Y1 = Math.Round(allX1(i) - minX),  ' x1 thực → Y1
                .X2 = Math.Round(allY2(i) - minY),  ' y2 thực → X2
                .Y2 = Math.Round(allX2(i) - minX),  ' x2 thực → Y2
                .SectionB = 300,
                .SectionH = 500
            }
            ' Tự nhận dạng X/Y: trục X nếu chiều dài theo Y lớn hơn chiều dài theo X
            Dim dLen = Math.Abs(gl.X2 - gl.X1)  ' chiều dài trên trục X vật lý
            Dim dWid = Math.Abs(gl.Y2 - gl.Y1)  ' chiều dài trên trục Y vật lý
            ' X-type needs a strictly larger model Y span, so equal spans and zero-length segments
            ' become Y-type; the example above has dLen 7000 and dWid 0, so it is Y-type at
            ' Position 0.
            gl.IsXType = (dWid > dLen)
            ' Position is the mean across the thin direction, so a slightly sloped line sits at
            ' the average of its two ends.
            gl.Position = If(gl.IsXType, (gl.X1 + gl.X2) / 2, (gl.Y1 + gl.Y2) / 2)
            gl.Name = If(gl.IsXType, "TX_" & i, "TY_" & i)
            lines.Add(gl)
        Next

        _grid.GridLines = lines
        Dim sortedPosX = lines.Where(Function(g) g.IsXType).OrderBy(Function(g) g.Position).ToList()
        Dim sortedPosY = lines.Where(Function(g) Not g.IsXType).OrderBy(Function(g) g.Position).ToList()

        ' The axis lists are cleared and rebuilt, so any axes already in the grid are replaced.
        _grid.AxesX.Clear()
        ' Distinct compares exact values, so lines merge into one axis only when positions match
        ' exactly. Example: positions 0, 6000, 6000, 13500 give three axes with Spacing 0, 6000,
        ' 7500 and Coordinate 0, 6000, 13500.
        Dim uniqueX = sortedPosX.Select(Function(g) g.Position).Distinct().OrderBy(Function(p) p).ToList()
        For ai = 0 To uniqueX.Count - 1
            Dim gax As New KHUNG_BTCT_3D.GridAxis() With {
                .Spacing = If(ai = 0, 0.0, uniqueX(ai) - uniqueX(ai - 1)),
                .Coordinate = uniqueX(ai) - uniqueX(0),
                .SectionB = 300, .SectionH = 500}
            gax.Id = _grid.NextAxisXName() : gax.Name = gax.Id
            _grid.AxesX.Add(gax)
        Next
        _grid.RecalcCoordinates(_grid.AxesX)

        _grid.AxesY.Clear()
        ' Y axes are built the same way from the Y-type positions.
        Dim uniqueY = sortedPosY.Select(Function(g) g.Position).Distinct().OrderBy(Function(p) p).ToList()
        For ai = 0 To uniqueY.Count - 1
            Dim gay As New KHUNG_BTCT_3D.GridAxis() With {
                .Spacing = If(ai = 0, 0.0, uniqueY(ai) - uniqueY(ai - 1)),
                .Coordinate = uniqueY(ai) - uniqueY(0),
                .SectionB = 300, .SectionH = 500}
            gay.Id = _grid.NextAxisYName() : gay.Name = gay.Id
            _grid.AxesY.Add(gay)
        Next
        _grid.RecalcCoordinates(_grid.AxesY)

        ' Tự động sinh cột-tường-dầm từ lưới trục đã lấy
        AutoGenerateMembers()
        RefreshAllGrids()
        Send3DModel(True)
        ' The first count is segments; the X/Y counts are distinct axes after merging.
        SetStatus("✓ Đã lấy " & _grid.GridLines.Count & " đường trục từ lớp [" & layerDisplay & "] — " &
             uniqueX.Count & " trục X, " & uniqueY.Count & " trục Y")
    End Sub


End Class
