' Imports the AutoCAD grid into the WPF window and provides small UI helpers. The button handler
' hides the window and has the user pick sample lines in the active drawing to learn their layers.
' It then window-selects every line or polyline on those layers and shifts the endpoints so the
' smallest coordinate becomes zero. The lines are split into X and Y grid lines and merged into
' axis lists on _grid by exact position, after which members are regenerated and the views
' redrawn. Other helpers fill the story combo and the summary label, parse numbers with a
' fallback, and intersect two 2D lines.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits Window


    ''' <summary>
    ''' Builds the export story list in this order: a synthetic "ALL" entry, every axis in
    ''' _grid.AxesZ, then a "Mái" entry only if at least one active slab cell belongs to that story.
    ''' </summary>
    Private Sub RefreshStoryCombo()
        Dim allStories As New List(Of KHUNG_BTCT_3D.GridAxis)
        allStories.Add(New KHUNG_BTCT_3D.GridAxis() With {.Id = "ALL", .Name = "── Tất cả tầng ──"})
        allStories.AddRange(_grid.AxesZ)
        If _slabCells.Cells.Any(Function(c) c.StoryId = "Mái" AndAlso c.IsActive) Then
            allStories.Add(New KHUNG_BTCT_3D.GridAxis() With {.Id = "Mái", .Name = "Mái"})
        End If
        ' ItemsSource is set to Nothing before the new list is bound, so the combo is rebound from
        ' an empty state.
        cbo_ExportStory.ItemsSource = Nothing
        cbo_ExportStory.ItemsSource = allStories
        ' Index 1 is the first real story when there is one. With three stories the count is 4 and
        ' index 1 picks AxesZ(0). With no stories but an active roof cell, index 1 picks "Mái".
        ' Otherwise only "ALL" exists and index 0 is used.
        cbo_ExportStory.SelectedIndex = If(allStories.Count > 1, 1, 0)
    End Sub
    Private Sub UpdateModelInfoLabel()
        ' Only active members are counted. Slabs also need a positive thickness, but the story
        ' count takes every entry in AxesZ.
        Dim nCols = _members.Members.Where(Function(m) m.Type = KHUNG_BTCT_3D.MemberType.Column AndAlso m.IsActive).Count()
        Dim nBeams = _members.Members.Where(Function(m) m.Type = KHUNG_BTCT_3D.MemberType.Beam AndAlso m.IsActive).Count()
        Dim nSlabs = _slabCells.Cells.Where(Function(c) c.IsActive AndAlso c.Thickness > 0).Count()
        lbl_ModelInfo.Text = $"{_grid.AxesZ.Count} tầng | {nCols} cột | {nBeams} dầm | {nSlabs} ô sàn"
    End Sub
    Private Sub SetStatus(msg As String)
        lbl_Status.Text = msg
    End Sub
    ''' <summary>
    ''' Parses with the current culture. Any text that fails to parse, including Nothing or an empty
    ''' string, returns def; for example "abc" with def 200 gives 200.
    ''' </summary>
    Private Function CDblSafe(s As String, def As Double) As Double
        Dim v As Double
        If Double.TryParse(s, v) Then Return v
        Return def
    End Function
    Private Sub btn_GetGridFromCAD_Click(sender As Object, e As RoutedEventArgs)
        ' The undo snapshot is pushed before the active-document check, so a cancelled or failed
        ' import still leaves an undo step.
        PushUndo()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim ed = doc.Editor
        Dim db = doc.Database
        ' The window is hidden so the user can pick in the drawing. Every return path below calls
        ' Me.Show first.
        Me.Hide()

        Dim layerSet As New HashSet(Of String)
        Try
            Using doc.LockDocument()
                ' "*LINE" is a wildcard on the entity type name. It can match types that the read
                ' loop later ignores, because that loop keeps only Line and Polyline.
                Dim lineFilter = New SelectionFilter(New TypedValue() {
                    New TypedValue(DxfCode.Start, "*LINE")
                })
                Dim lineOpts As New PromptSelectionOptions()
                lineOpts.MessageForAdding = vbLf & "Chọn line/pline mẫu để lấy layer lưới trục, Enter để kết thúc: "
                lineOpts.MessageForRemoval = vbLf & "Bỏ chọn: "
                Dim lineRes = ed.GetSelection(lineOpts, lineFilter)
                If lineRes.Status <> PromptStatus.OK Then Me.Show() : Return
                Using t = db.TransactionManager.StartTransaction()
                    For Each id As ObjectId In lineRes.Value.GetObjectIds()
                        Dim ent = TryCast(t.GetObject(id, OpenMode.ForRead), Entity)
                        ' The HashSet keeps each layer once, even if several sample lines share
                        ' it.
                        If ent IsNot Nothing Then layerSet.Add(ent.Layer)
                    Next
                    t.Commit()
                End Using
            End Using
        Catch ex As System.Exception
            Me.Show()
            MessageBox.Show("Lỗi khi chọn đối tượng: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End Try
        If layerSet.Count = 0 Then Me.Show() : Return

        Dim typedValues As New List(Of TypedValue)()
        Dim layerDisplay = String.Join(", ", layerSet)
        ' For several layers the filter is an OR of one AND group per layer (type *LINE and that
        ' layer). A single layer needs no operator brackets.
        If layerSet.Count > 1 Then
            typedValues.Add(New TypedValue(DxfCode.Operator, "<OR"))
            For Each ltName As String In layerSet
                typedValues.Add(New TypedValue(DxfCode.Operator, "<AND"))
                typedValues.Add(New TypedValue(DxfCode.Start, "*LINE"))
                typedValues.Add(New TypedValue(DxfCode.LayerName, ltName))
                typedValues.Add(New TypedValue(DxfCode.Operator, "AND>"))
            Next
            typedValues.Add(New TypedValue(DxfCode.Operator, "OR>"))
        Else
            typedValues.Add(New TypedValue(DxfCode.Start, "*LINE"))
            typedValues.Add(New TypedValue(DxfCode.LayerName, layerSet.First()))
        End If
        Dim filter = New SelectionFilter(typedValues.ToArray())

        Dim lineX1 As New List(Of Double)()
        Dim lineY1 As New List(Of Double)()
        Dim lineX2 As New List(Of Double)()
        Dim lineY2 As New List(Of Double)()
        Try
            Using doc.LockDocument()
                Dim opts As New PromptSelectionOptions()
                opts.MessageForAdding = vbLf & "Quét vùng lưới trục (lớp: " & layerDisplay & "): "
                opts.MessageForRemoval = vbLf & "Bỏ chọn: "
                Dim res = ed.GetSelection(opts, filter)
                If res.Status <> PromptStatus.OK Then Me.Show() : Return
                Using t = db.TransactionManager.StartTransaction()
                    Dim objs = res.Value.GetObjectIds()
                    For Each id As ObjectId In objs
                        Dim ent = TryCast(t.GetObject(id, OpenMode.ForRead), Entity)
                        If TypeOf ent Is Line Then
                            Dim ln As Line = CType(ent, Line)
                            lineX1.Add(ln.StartPoint.X)
                            lineY1.Add(ln.StartPoint.Y)
                            lineX2.Add(ln.EndPoint.X)
                            lineY2.Add(ln.EndPoint.Y)
                        ElseIf TypeOf ent Is Polyline Then
                            Dim pl As Polyline = CType(ent, Polyline)
                            ' Only the first and last vertices are used, so a polyline with bends
                            ' becomes one straight segment between its ends. Polylines with fewer
                            ' than two vertices are skipped.
                            If pl.NumberOfVertices < 2 Then Continue For
                            Dim p0 As Point3d = pl.GetPoint3dAt(0)
                            Dim p1 As Point3d = pl.GetPoint3dAt(pl.NumberOfVertices - 1)
                            lineX1.Add(p0.X)
                            lineY1.Add(p0.Y)
                            lineX2.Add(p1.X)
                            lineY2.Add(p1.Y)
                        End If
                    Next
                    t.Commit()
                End Using
            End Using
        Catch ex As System.Exception
            Me.Show()
            MessageBox.Show("Lỗi khi đọc dữ liệu: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End Try
        Me.Show()

        ' This is reached when the selection held only matched types that are neither Line nor
        ' Polyline.
        If lineX1.Count = 0 Then
            MessageBox.Show("Không tìm thấy line/pline trên lớp '" & layerDisplay & "'.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' ── TÌM ORIGIN (GÓC DƯỚI-TRÁI GRIP) ──────────────────────────
        Dim lg_allY As New List(Of Double)()
        Dim lg_allX As New List(Of Double)()
        For i As Integer = 0 To lineX1.Count - 1
            lg_allY.Add(lineY1(i)) : lg_allY.Add(lineY2(i))
            lg_allX.Add(lineX1(i)) : lg_allX.Add(lineX2(i))
        Next
        ' Model X is taken from CAD Y and model Y from CAD X. Each is shifted by the minimum of
        ' the CAD values it is built from, so the lowest point of each set lands at 0.
        Dim lg_minXcad As Double = lg_allY.Min()
        Dim lg_minYcad As Double = lg_allX.Min()

        ' Tách và Gán Tên Vật lý ở CAD ly gốc
        Dim tempGL As New List(Of KHUNG_BTCT_3D.GridLine)()
        For i As Integer = 0 To lineX1.Count - 1
            Dim gl As New KHUNG_BTCT_3D.GridLine() With {
                        .Id = "GL_" & CStr(i),
                        .X1 = Math.Round(lineY1(i) - lg_minXcad), .Y1 = Math.Round(lineX1(i) - lg_minYcad),
                        .X2 = Math.Round(lineY2(i) - lg_minXcad), .Y2 = Math.Round(lineX2(i) - lg_minYcad),
                        .SectionB = 300, .SectionH = 500
                    }
            ' A line counts as X type when its model Y extent exceeds its X extent, and its
            ' Position is then its mid X. When dx equals dy the line falls to Y type. The Ids and
            ' names reuse the overall index i, so the TX_ and TY_ numbering has gaps.
            Dim lgDx As Double = Math.Abs(gl.X2 - gl.X1)
            Dim lgDy As Double = Math.Abs(gl.Y2 - gl.Y1)
            gl.IsXType = (lgDy > lgDx)
            gl.Position = If(gl.IsXType, (gl.X1 + gl.X2) / 2, (gl.Y1 + gl.Y2) / 2)
            gl.Name = If(gl.IsXType, "TX_" & CStr(i), "TY_" & CStr(i))
            tempGL.Add(gl)
        Next
        ' The existing grid lines are replaced outright rather than merged.
        _grid.GridLines = tempGL

        ' Tách nhóm tự động
        Dim xLines = tempGL.Where(Function(g) g.IsXType).OrderBy(Function(g) g.Position).ToList()
        Dim yLines = tempGL.Where(Function(g) Not g.IsXType).OrderBy(Function(g) g.Position).ToList()

        ' ── NHÓM CÁC ĐƯỜNG "X" (DỌC) GẦN NHAU VÀO 1 TRỤC ──────────────────
        _grid.AxesX.Clear()
        ' Positions are merged only when they are exactly equal after rounding. For example, 0,
        ' 3000, 3000 and 7500 give three axes with spacings 0, 3000 and 4500 and coordinates 0,
        ' 3000 and 7500.
        Dim rawXPos2 = xLines.Select(Function(gl) gl.Position).Distinct().OrderBy(Function(p) p).ToList()
        For i As Integer = 0 To rawXPos2.Count - 1
            Dim ax As New KHUNG_BTCT_3D.GridAxis() With {
                        .Spacing = If(i = 0, 0, rawXPos2(i) - rawXPos2(i - 1)),
                        .Coordinate = rawXPos2(i) - rawXPos2(0),
                        .SectionB = 300, .SectionH = 500
                    }
            ' Id and Name come from the grid's own generator, so the CAD layer names are not
            ' carried over to the axes.
            ax.Id = _grid.NextAxisXName() : ax.Name = ax.Id
            _grid.AxesX.Add(ax)
        Next
        _grid.RecalcCoordinates(_grid.AxesX)

        ' ── NHÓM CÁC ĐƯỜNG "Y" (NGANG) GẦN NHAU VÀO 1 TRỤC ───────────────────
        _grid.AxesY.Clear()
        Dim rawYPos2 = yLines.Select(Function(gl) gl.Position).Distinct().OrderBy(Function(p) p).ToList()
        For i As Integer = 0 To rawYPos2.Count - 1
            Dim ay As New KHUNG_BTCT_3D.GridAxis() With {
                        .Spacing = If(i = 0, 0, rawYPos2(i) - rawYPos2(i - 1)),
                        .Coordinate = rawYPos2(i) - rawYPos2(0),
                        .SectionB = 300, .SectionH = 500
                    }
            ay.Id = _grid.NextAxisYName() : ay.Name = ay.Id
            _grid.AxesY.Add(ay)
        Next
        _grid.RecalcCoordinates(_grid.AxesY)

        ' 3. Tự động sinh Member và Hiển thị Lên Cây + Render 3D
        AutoGenerateMembers()

        ' Cập nhật Giao diện toàn hệ thống và Chạy vẽ 3D
        RefreshAllGrids()
        Send3DModel(True)
        SetStatus($"✓ Đã lấy {tempGL.Count} đường trục từ lớp [{layerDisplay}] — {rawXPos2.Count} trục X, {rawYPos2.Count} trục Y")
    End Sub
    ''' <summary>
    ''' Solves p1 + t·d1 = p3 + u·d2 using 2D cross products. For (0,0)-(10,0) and (5,-5)-(5,5): d1
    ''' = (10,0), d2 = (0,10), denom = 100, t = 0.5 and u = 0.5, which gives (5,0).
    ''' </summary>
    Private Function LineIntersect2D(x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                                     x3 As Double, y3 As Double, x4 As Double, y4 As Double,
                                     ByRef px As Double, ByRef py As Double,
                                     Optional checkBounds As Boolean = False,
                                     Optional tol As Double = 0.05) As Boolean
        ' Trả về tọa độ Giao điểm thực tế của 2 đường thẳng Vô hạn (lineIntersect2d)
        Dim d1x As Double = x2 - x1 : Dim d1y As Double = y2 - y1
        Dim d2x As Double = x4 - x3 : Dim d2y As Double = y4 - y3
        Dim denom As Double = d1x * d2y - d1y * d2x
        ' When the lines are parallel or nearly parallel, the method returns False before px and
        ' py are assigned, so they keep the caller's values.
        If Math.Abs(denom) < 0.001 Then Return False ' 2 đường song song, hoặc sai số float quá bé.

        Dim t As Double = ((x3 - x1) * d2y - (y3 - y1) * d2x) / denom
        Dim u As Double = ((x3 - x1) * d1y - (y3 - y1) * d1x) / denom
        px = x1 + t * d1x : py = y1 + t * d1y
        ' The tolerance is a fraction of each segment's length, not a distance. px and py are set
        ' even when this bounds test fails.
        If checkBounds Then
            Return (t >= -tol AndAlso t <= 1.0 + tol AndAlso u >= -tol AndAlso u <= 1.0 + tol)
        Else
            Return True
        End If
    End Function
End Class
