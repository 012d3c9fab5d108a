' Turns the grid axes, active members, active slab cells, grid lines and column foundations into
' nested anonymous objects, and handles the buttons that edit the X, Y and story axis lists. Most
' axis handlers check the text boxes, change one `_grid` axis list, recompute coordinates, refresh
' the data grid, call `AutoGenerateMembers` and then `Send3DModel`, in that order. The selection
' handlers store the chosen axis in `_editingAxisX`/`_editingAxisY`, and the edit buttons need
' that. The CAD pick handlers hide the window, collect drawing points, and rebuild a whole axis
' list from distinct rounded coordinates.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits Window

    ' ////////////////////////////////all grid & members/////////////////////////////////////////////////

    Private Function BuildModelJson(Optional resetHidden As Boolean = False) As Object
        ' The origin stays 0 when there are no grid lines. Otherwise it is the smallest `Position`
        ' among X-type lines and among the other lines, and it is later subtracted from every grid
        ' line endpoint. Example: X-type positions 5000 and 2000 give `xOrigin` 2000.
        Dim xOrigin As Double = 0.0
        Dim yOrigin As Double = 0.0
        ' If lines of only one kind exist, `FirstOrDefault` returns `Nothing` for the other kind
        ' and that origin stays 0.
        If _grid.GridLines.Count > 0 Then
            Dim firstXline = _grid.GridLines.Where(Function(g) g.IsXType).OrderBy(Function(g) g.Position).FirstOrDefault()
            Dim firstYline = _grid.GridLines.Where(Function(g) Not g.IsXType).OrderBy(Function(g) g.Position).FirstOrDefault()
            If firstXline IsNot Nothing Then xOrigin = firstXline.Position
            If firstYline IsNot Nothing Then yOrigin = firstYline.Position
        End If
        Dim axesX = _grid.AxesX.Select(Function(a) AxisToJson(a)).ToList()
        Dim axesY = _grid.AxesY.Select(Function(a) AxisToJson(a)).ToList()
        ' Story axes use the longer serializer, which also carries story height, top extension,
        ' slab thickness and slab offset.
        Dim axesZ = _grid.AxesZ.Select(Function(a) AxisToJsonZ(a)).ToList()
        ' Inactive members and slab cells are left out of the lists entirely rather than sent with
        ' a flag.
        Dim members = _members.Members.Where(Function(m) m.IsActive).Select(Function(m) MemberToJson(m)).ToList()
        Dim slabs = _slabCells.Cells.Where(Function(c) c.IsActive).Select(Function(c) SlabCellToJson(c)).ToList()
        Return New With {
            .axesX = axesX,
            .axesY = axesY,
            .axesZ = axesZ,
            .members = members,
            .slabCells = slabs,
            .gridLines = _grid.GridLines.Select(Function(g) GridLineToJson(g, xOrigin, yOrigin)).ToList(),
            .foundations = FoundationsToJson().ToList(),
            .resetHidden = resetHidden
        }
    End Function

    ''' <summary>
    ''' Builds one entry for each distinct active column location, in `_members.Members` order. A
    ''' column is keyed either by its rounded absolute position ("OBL:x_y") or by its end and start
    ''' axis ids. Columns on different stories that share a key give a single entry. Stored design
    ''' data is used when present, and defaults otherwise.
    ''' </summary>
    Private Function FoundationsToJson() As IEnumerable(Of Object)
        Dim foundations As New List(Of Object)()
        Dim seenKeys As New HashSet(Of String)()
        Dim oblCounter As Integer = 0
        For Each m In _members.Members
            If m.Type <> MemberType.Column OrElse Not m.IsActive Then Continue For
            Dim mKey As String
            If m.UseAbsolutePos Then
                ' `CInt` rounds to the nearest integer with halves to even, so 1234.5 becomes 1234
                ' and 1235.5 becomes 1236. Columns whose positions round to the same pair share
                ' one foundation.
                mKey = "OBL:" & CInt(m.PosX1) & "_" & CInt(m.PosY1)
            Else
                mKey = m.AxisIdEnd & "-" & m.AxisIdStart
            End If
            ' The key is marked as seen before the hidden check, so a hidden key also suppresses
            ' any later column with the same key.
            If seenKeys.Contains(mKey) Then Continue For
            seenKeys.Add(mKey)
            If _hiddenFoundations.Contains(mKey) Then Continue For
            ' The counter grows only for visible absolute-position columns, so hidden ones do not
            ' use up a number. Example: with three such keys and the second hidden, the third is
            ' numbered 2.
            If mKey.StartsWith("OBL:") Then oblCounter += 1
            Dim lblName As String = GetFoundationDisplayName(mKey, oblCounter)
            Dim data As PilecapDesignData = Nothing
            ' A column with no stored design gets a fresh `PilecapDesignData`, and its default
            ' values are what get serialized.
            If Not _foundations.TryGetValue(mKey, data) Then data = New PilecapDesignData()
            Dim colCx As Integer = data.ColCx
            Dim colCy As Integer = data.ColCy
            Dim colX As Integer = data.ColX
            Dim colY As Integer = data.ColY
            ' When the design has a column list, the first column's size and offset replace the
            ' scalar `ColCx`/`ColCy`/`ColX`/`ColY`. Any further columns are not included in this
            ' entry.
            If data.Columns IsNot Nothing AndAlso data.Columns.Count > 0 Then
                Dim firstCol = data.Columns(0)
                colCx = firstCol.Cx
                colCy = firstCol.Cy
                colX = firstCol.X
                colY = firstCol.Y
            End If
            ' `isDesigned` lets the receiver tell stored designs apart from the default values
            ' filled in above.
            foundations.Add(New With {
                .colKey = mKey, .displayName = lblName,
                .lx = data.Lx, .ly = data.Ly, .h = data.H, .lx1 = data.Lx1, .ly1 = data.Ly1,
                .hCoCot = data.HCoCot, .soCanh = data.SoCanh, .phuongVe = data.PhuongVe,
                .colCx = colCx, .colCy = colCy, .colX = colX, .colY = colY,
                .isDesigned = _foundations.ContainsKey(mKey)
            })
        Next
        Return foundations
    End Function

    ''' <summary>
    ''' The X/Y axis form carries only identity, spacing and coordinate; `SectionB`/`SectionH` are
    ''' not included.
    ''' </summary>
    Private Function AxisToJson(ByVal a As GridAxis) As Object
        Return New With {.id = a.Id, .name = a.Name, .spacing = a.Spacing, .coordinate = a.Coordinate}
    End Function

    Private Function AxisToJsonZ(ByVal a As GridAxis) As Object
        Return New With {.id = a.Id, .name = a.Name, .spacing = a.Spacing,
                         .coordinate = a.Coordinate, .storyHeight = a.StoryHeight,
                         .topExtension = a.TopExtension, .slabThickness = a.SlabThickness, .slabOffset = a.SlabOffset}
    End Function

    ''' <summary>
    ''' `Type` is sent as the enum member name, not its numeric value.
    ''' </summary>
    Private Function MemberToJson(ByVal m As Member) As Object
        Return New With {
            .id = m.Id, .name = m.Name, .type = m.Type.ToString(),
            .b = m.B, .h = m.H, .offsetB1 = m.OffsetB1, .offsetB1y = m.OffsetB1y,
            .storyId = m.StoryId, .axisIdStart = m.AxisIdStart, .axisIdEnd = m.AxisIdEnd, .axisIdPerp = m.AxisIdPerp,
            .isActive = m.IsActive, .useAbsolutePos = m.UseAbsolutePos,
            .posX1 = m.PosX1, .posY1 = m.PosY1, .posX2 = m.PosX2, .posY2 = m.PosY2}
    End Function

    Private Function SlabCellToJson(ByVal c As SlabCell) As Object
        Return New With {.id = c.Id, .name = c.Name, .storyId = c.StoryId, .belowStoryId = c.BelowStoryId, .axisX1Id = c.AxisX1Id, .axisY1Id = c.AxisY1Id,
                         .thickness = c.Thickness, .slabOffset = c.SlabOffset, .polyX = c.PolyX, .polyY = c.PolyY
                         }
    End Function

    ''' <summary>
    ''' Only the endpoints are shifted by the base; `position` stays in the unshifted frame.
    ''' Example: `baseX` 2000 and `X1` 3500 give `x1` 1500.
    ''' </summary>
    Private Function GridLineToJson(ByVal g As GridLine, Optional ByVal baseX As Double = 0.0, Optional ByVal baseY As Double = 0.0) As Object
        Return New With {
            .id = g.Id,
            .name = g.Name,
            .x1 = g.X1 - baseX,
            .y1 = g.Y1 - baseY,
            .x2 = g.X2 - baseX,
            .y2 = g.Y2 - baseY,
            .isXType = g.IsXType,
            .position = g.Position
        }
    End Function

    ''' <summary>
    ''' Appends a new axis at the end of `AxesX`. Spacing must parse and be greater than 0. The name
    ''' defaults to `NextAxisXName` when the box is blank, and `RecalcCoordinates` then derives the
    ''' coordinates.
    ''' </summary>
    Private Sub btnXAdd_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim spacing As Double = 0.0
        If Not Double.TryParse(txt_Xspacing.Text, spacing) OrElse spacing <= 0 Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        Dim axName As String = If(txt_Xname.Text.Trim() <> "", txt_Xname.Text.Trim(), _grid.NextAxisXName())
        ' The name comparison ignores case through `ToUpper`, so "a" is rejected when "A" already
        ' exists.
        If _grid.AxesX.Any(Function(a) a.Name.ToUpper() = axName.ToUpper()) Then
            MessageBox.Show("Trục Y '" & axName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        Dim ax As New GridAxis() With {.Spacing = spacing, .Name = axName, .SectionB = CDblSafe(txt_XBeamB.Text, 300), .SectionH = CDblSafe(txt_XBeamH.Text, 500)}
        ' `Id` is set equal to the name, so axis ids stay unique as long as names are.
        ax.Id = ax.Name
        _grid.AxesX.Add(ax)
        ' Clearing the edit target means the edit button needs a fresh selection after an add.
        _editingAxisX = Nothing
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshAxisXGrid()
        txt_Xname.Text = ""
        AutoGenerateMembers()
        Send3DModel(False)
    End Sub

    ''' <summary>
    ''' Applies the text boxes to the axis chosen through `dgX_SelectionChanged`.
    ''' </summary>
    Private Sub btnXEdit_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If _editingAxisX Is Nothing Then SetStatus("Chọn một trục trong danh sách trước khi sửa.") : Exit Sub
        Dim spacing As Double = 0.0
        ' A value that is not greater than 0 is refused only for axes after the first. For the
        ' axis at index 0, any value that parses is accepted, and its box shows "0".
        If Not Double.TryParse(txt_Xspacing.Text, spacing) OrElse (spacing <= 0 AndAlso _grid.AxesX.IndexOf(_editingAxisX) <> 0) Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        Dim newName As String = txt_Xname.Text.Trim()
        ' The duplicate check skips the axis being edited, so re-entering its own name, even in
        ' different case, is allowed.
        If newName <> "" AndAlso _grid.AxesX.Any(Function(a) a IsNot _editingAxisX AndAlso a.Name.ToUpper() = newName.ToUpper()) Then
            MessageBox.Show("Trục Y '" & newName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        _editingAxisX.Spacing = spacing
        ' A blank name box keeps the current name instead of clearing it.
        _editingAxisX.Name = If(newName = "", _editingAxisX.Name, newName)
        _editingAxisX.SectionB = CDblSafe(txt_XBeamB.Text, 300)
        _editingAxisX.SectionH = CDblSafe(txt_XBeamH.Text, 500)
        ' `Id` follows a rename, so a renamed axis gets a new `Id`.
        _editingAxisX.Id = _editingAxisX.Name
        Dim axName As String = _editingAxisX.Name
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshAxisXGrid()
        AutoGenerateMembers()
        Send3DModel(False)
        SetStatus("✓ Đã lưu trục Y: " & axName)
    End Sub

    ''' <summary>
    ''' Deletes `dgX.SelectedItem` directly, not `_editingAxisX`, and does nothing when no row is
    ''' selected.
    ''' </summary>
    Private Sub btnXDel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim sel As GridAxis = TryCast(dgX.SelectedItem, GridAxis)
        If sel Is Nothing Then Exit Sub
        If MessageBox.Show("Xóa trục " & sel.Name & "?", "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            _grid.AxesX.Remove(sel)
            _grid.RecalcCoordinates(_grid.AxesX)
            RefreshAxisXGrid()
            AutoGenerateMembers()
            Send3DModel(False)
        End If
    End Sub

    ''' <summary>
    ''' The list is left empty, so no coordinate recalculation is done before the members are
    ''' regenerated.
    ''' </summary>
    Private Sub btnXDelAll_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If MessageBox.Show("Xóa toàn bộ trục Y?", "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Warning) = MessageBoxResult.Yes Then
            _grid.AxesX.Clear()
            RefreshAxisXGrid()
            AutoGenerateMembers()
            Send3DModel(False)
        End If
    End Sub

    Private Sub btnXFromCAD_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The undo snapshot is taken before the pick, so it is recorded even when the pick is
        ' cancelled or rejected.
        PushUndo()
        ' The flag is reset before picking and read afterwards; when it is set, the handler leaves
        ' without touching the grid.
        SYS_GET_OUT = False
        ' The window is hidden so the user can pick in the drawing, and it is shown again before
        ' any result is checked.
        Me.Hide()
        Dim pts As ArrayList = Get_Point_Array("Chọn điểm trên các trục X (sang phải — A,B,C): ")
        Me.Show()
        If SYS_GET_OUT Then Exit Sub
        ' The two-point minimum applies to the raw picks. Two picks that round to the same
        ' coordinate still produce a single axis.
        If pts.Count < 2 Then MessageBox.Show("Cần chọn ít nhất 2 điểm!", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information) : Exit Sub

        ' collect unique Y coordinates, sort ascending (close to far = A,B,C,...)
        Dim ySet As New List(Of Double)
        ' Y values are rounded to whole units, and duplicates are dropped. Example: Y values 0.4,
        ' 6000.2 and 5999.8 give the set {0, 6000}.
        For Each p As Point3d In pts
            Dim yy As Double = Math.Round(p.Y)
            If Not ySet.Any(Function(v) v = yy) Then ySet.Add(yy)
        Next
        ySet.Sort()

        ' Existing X axes are discarded and fully replaced by the picked ones.
        _grid.AxesX.Clear()
        Dim baseY As Double = ySet(0)  ' smallest = A
        For i As Integer = 0 To ySet.Count - 1
            Dim ax As New GridAxis()
            ax.Id = _grid.NextAxisXName()
            ax.Name = ax.Id
            ' Example: sorted values 0, 6000 and 13500 give spacings 0, 6000 and 7500, and
            ' coordinates 0, 6000 and 13500 relative to the smallest value.
            ax.Spacing = If(i = 0, 0, ySet(i) - ySet(i - 1))
            ax.Coordinate = ySet(i) - baseY  ' relative coord
            ' Picked X axes get a fixed 300 by 500 section instead of reading the section text
            ' boxes.
            ax.SectionB = 300
            ax.SectionH = 500
            _grid.AxesX.Add(ax)
        Next
        _grid.RecalcCoordinates(_grid.AxesX)
        AutoGenerateMembers()
        RefreshAllGrids()
        ' Passes True, unlike the single-axis handlers, which pass False.
        Send3DModel(True)
        SetStatus("✓ Đã lấy " & ySet.Count & " trục X từ AutoCAD")
    End Sub

    ''' <summary>
    ''' Loads the selected axis into the edit boxes and makes it the edit target. The first axis
    ''' shows spacing 0 with its box locked.
    ''' </summary>
    Private Sub dgX_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles dgX.SelectionChanged
        Dim sel As GridAxis = TryCast(dgX.SelectedItem, GridAxis)
        If sel IsNot Nothing Then
            _editingAxisX = sel
            Dim isFirst As Boolean = _grid.AxesX.IndexOf(sel) = 0
            txt_Xspacing.Text = If(isFirst, "0", sel.Spacing.ToString())
            txt_Xspacing.IsEnabled = Not isFirst
            txt_Xname.Text = sel.Name
            txt_XBeamB.Text = sel.SectionB.ToString()
            txt_XBeamH.Text = sel.SectionH.ToString()
        Else
            ' With no selection, the edit target is cleared and the spacing box is enabled again
            ' for adding.
            _editingAxisX = Nothing
            txt_Xspacing.IsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the X add, on `AxesY` with `NextAxisYName` naming.
    ''' </summary>
    Private Sub btnYAdd_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim spacing As Double = 0.0
        If Not Double.TryParse(txt_Yspacing.Text, spacing) OrElse spacing <= 0 Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        Dim axName As String = If(txt_Yname.Text.Trim() <> "", txt_Yname.Text.Trim(), _grid.NextAxisYName())
        If _grid.AxesY.Any(Function(a) a.Name.ToUpper() = axName.ToUpper()) Then
            MessageBox.Show("Trục X '" & axName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        Dim ax As New GridAxis() With {.Spacing = spacing, .Name = axName, .SectionB = CDblSafe(txt_YBeamB.Text, 300), .SectionH = CDblSafe(txt_YBeamH.Text, 500)}
        ax.Id = ax.Name
        _grid.AxesY.Add(ax)
        _editingAxisY = Nothing
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshAxisYGrid()
        txt_Yname.Text = ""
        AutoGenerateMembers()
        Send3DModel(False)
    End Sub

    ''' <summary>
    ''' Same rules as the X edit, applied to `_editingAxisY` and `AxesY`; the axis at index 0
    ''' accepts any spacing that parses.
    ''' </summary>
    Private Sub btnYEdit_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If _editingAxisY Is Nothing Then SetStatus("Chọn một trục trong danh sách trước khi sửa.") : Exit Sub
        Dim spacing As Double = 0.0
        If Not Double.TryParse(txt_Yspacing.Text, spacing) OrElse (spacing <= 0 AndAlso _grid.AxesY.IndexOf(_editingAxisY) <> 0) Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        Dim newName As String = txt_Yname.Text.Trim()
        If newName <> "" AndAlso _grid.AxesY.Any(Function(a) a IsNot _editingAxisY AndAlso a.Name.ToUpper() = newName.ToUpper()) Then
            MessageBox.Show("Trục X '" & newName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        _editingAxisY.Spacing = spacing
        _editingAxisY.Name = If(newName = "", _editingAxisY.Name, newName)
        _editingAxisY.SectionB = CDblSafe(txt_YBeamB.Text, 300)
        _editingAxisY.SectionH = CDblSafe(txt_YBeamH.Text, 500)
        _editingAxisY.Id = _editingAxisY.Name
        Dim axName As String = _editingAxisY.Name
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshAxisYGrid()
        AutoGenerateMembers()
        Send3DModel(False)
        SetStatus("✓ Đã lưu trục X: " & axName)
    End Sub

    ''' <summary>
    ''' Removes the row selected in `dgY` after confirmation, then recomputes the coordinates of the
    ''' remaining Y axes.
    ''' </summary>
    Private Sub btnYDel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim sel As GridAxis = TryCast(dgY.SelectedItem, GridAxis)
        If sel Is Nothing Then Exit Sub
        If MessageBox.Show("Xóa trục " & sel.Name & "?", "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            _grid.AxesY.Remove(sel)
            _grid.RecalcCoordinates(_grid.AxesY)
            RefreshAxisYGrid()
            AutoGenerateMembers()
            Send3DModel(False)
        End If
    End Sub

    ''' <summary>
    ''' Empties `AxesY` without recomputing, then regenerates the members and resends the model.
    ''' </summary>
    Private Sub btnYDelAll_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If MessageBox.Show("Xóa toàn bộ trục X?", "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Warning) = MessageBoxResult.Yes Then
            _grid.AxesY.Clear()
            RefreshAxisYGrid()
            AutoGenerateMembers()
            Send3DModel(False)
        End If
    End Sub

    ''' <summary>
    ''' Picks points and builds the Y axes from their distinct rounded X values, sorted ascending,
    ''' with the undo snapshot and cancel checks of the X version.
    ''' </summary>
    Private Sub btnYFromCAD_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        PushUndo()
        SYS_GET_OUT = False
        Me.Hide()
        Dim pts As ArrayList = Get_Point_Array("Chọn điểm trên các trục Y (vào trong — 1,2,3): ")
        Me.Show()
        If SYS_GET_OUT Then Exit Sub
        If pts.Count < 2 Then MessageBox.Show("Cần chọn ít nhất 2 điểm!", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information) : Exit Sub
        ' collect unique X coordinates, sort ascending (left to right = 1,2,3,...)
        Dim xSet As New List(Of Double)
        For Each p As Point3d In pts
            ' X values are rounded, then deduplicated in the same way as the Y values in the X
            ' handler.
            Dim xx As Double = Math.Round(p.X)
            If Not xSet.Any(Function(v) v = xx) Then xSet.Add(xx)
        Next
        xSet.Sort()

        _grid.AxesY.Clear()
        Dim baseX As Double = xSet(0)  ' leftmost
        For i As Integer = 0 To xSet.Count - 1
            Dim ax As New GridAxis()
            ax.Id = _grid.NextAxisYName()
            ax.Name = ax.Id
            ax.Spacing = If(i = 0, 0, xSet(i) - xSet(i - 1))
            ax.Coordinate = xSet(i) - baseX  ' relative coord
            ' Picked Y axes default to a 200 by 500 section, unlike the 300 by 500 used for X
            ' axes.
            ax.SectionB = 200
            ax.SectionH = 500
            _grid.AxesY.Add(ax)
        Next
        _grid.RecalcCoordinates(_grid.AxesY)
        AutoGenerateMembers()
        RefreshAllGrids()
        Send3DModel(True)
        SetStatus("✓ Đã lấy " & xSet.Count & " trục Y từ AutoCAD")
    End Sub

    ''' <summary>
    ''' Mirrors the X selection handler for `dgY`, locking the spacing box when the first Y axis is
    ''' selected.
    ''' </summary>
    Private Sub dgY_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles dgY.SelectionChanged
        Dim sel As GridAxis = TryCast(dgY.SelectedItem, GridAxis)
        If sel IsNot Nothing Then
            _editingAxisY = sel
            Dim isFirst As Boolean = _grid.AxesY.IndexOf(sel) = 0
            txt_Yspacing.Text = If(isFirst, "0", sel.Spacing.ToString())
            txt_Yspacing.IsEnabled = Not isFirst
            txt_Yname.Text = sel.Name
            txt_YBeamB.Text = sel.SectionB.ToString()
            txt_YBeamH.Text = sel.SectionH.ToString()
        Else
            _editingAxisY = Nothing
            txt_Yspacing.IsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds a story whose height must parse and be greater than 0, named by `NextStoryName` when
    ''' the box is blank.
    ''' </summary>
    Private Sub btnZAdd_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim spacing As Double = 0.0
        If Not Double.TryParse(txt_Zspacing.Text, spacing) OrElse spacing <= 0 Then
            MessageBox.Show("Nhập chiều cao tầng hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        Dim axName As String = If(txt_Zname.Text.Trim() <> "", txt_Zname.Text.Trim(), _grid.NextStoryName())
        If _grid.AxesZ.Any(Function(a) a.Name.ToUpper() = axName.ToUpper()) Then
            MessageBox.Show("Tầng '" & axName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        ' The entered height is stored as both `Spacing` and `StoryHeight`. The values 300, 300
        ' and 120 are the fallbacks passed to `CDblSafe` for column width, column depth and slab
        ' thickness.
        Dim ax As New GridAxis() With {.Spacing = spacing, .StoryHeight = spacing, .Name = axName, .SectionB = CDblSafe(txt_ZColB.Text, 300), .SectionH = CDblSafe(txt_ZColH.Text, 300), .SlabThickness = CDblSafe(txt_SlabThick.Text, 120)}
        ax.Id = ax.Name
        _grid.AxesZ.Add(ax)
        _editingAxisZ = Nothing
        ' Stories use `RecalcCoordinatesZ` rather than the planar `RecalcCoordinates`.
        _grid.RecalcCoordinatesZ(_grid.AxesZ)
        RefreshAxisZGrid() : RefreshStoryCombo()
        txt_Zname.Text = ""
        AutoGenerateMembers()
        Send3DModel(False)
    End Sub
End Class
