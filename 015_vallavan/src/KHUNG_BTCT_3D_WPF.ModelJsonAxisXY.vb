' Builds the anonymous object that carries the frame model (axes, active members, active slab
' cells, grid lines and foundations) to the 3D view, and handles the buttons and grids that edit
' the X, Y and Z axis lists. Each axis handler validates the text boxes, changes the matching list
' in _grid, recomputes coordinates, refreshes its data grid, then calls AutoGenerateMembers and
' Send3DModel so members follow the new axes. The selection handlers store the chosen axis in
' _editingAxisX or _editingAxisY, and the matching Edit button then changes that axis. The "from
' CAD" handlers replace a whole axis list with axes built from points picked in AutoCAD.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports bribeNia
Imports System.ComponentModel
Imports CutSteelsxCAD

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits Window
    ' ====================================================================
    '  CHIẾN LƯỢC VẼ 2 LOẠI MODEL — SẴN SÀNG CHO EXPORT ETABS
    ' --------------------------------------------------------------------
    '  Loại 1: CÔNG TRÌNH ĐƠN GIẢN
    '     - Các cột nằm TRÊN GIAO của các trục (hoặc hơi lệch)
    '     - Dầm nối giữa các trục, THEO DỌC các trục hoặc NGANG các trục
    '
    '  Loại 2: CÔNG TRÌNH LỆCH TRỤC / NHIỀU VẾ
    '     - Cột đặt LỆCH khỏi giao trục (VD: 1-A, 3-B)
    '     - Dầm vẽ xiên/chéo, có thể nối vế ngắn sang vế dài
    '
    '  Cả hai loại dùng CHUNG các thành phần:
    '     1. GridLine / GridAxis      → Hệ trục X, Y, Z + khoảng cách
    '     2. ColumnData / Member      → Cột (tiết diện Cx×Cy)
    '     3. BeamData / Member        → Dầm có tiết diện
    '     4. SlabCell / SlabCellCollection → Sàn
    '
    '  Thứ tự tạo trong WPF:
    '     Bước 1. Trục X
    '     Bước 2. Trục Y
    '     Bước 3. Trục Z   (tầng h)
    '     Bước 4. Cột
    '     Bước 5. Dầm
    '     Bước 6. Sàn
    '     Bước 7. Móng
    '  Khi thêm/xóa/sửa trục → TỰ ĐỘNG sinh lại member.
    ' ====================================================================


    '' ═══════════════════════════════════════════════════════════════════════
    ''  HELPER: Gom GridSystem + member + sàn + móng thành object cho JSON
    ''  resetHidden: True → báo phía 3D xóa danh sách ẩn
    ''═══════════════════════════════════════════════════════════════════════
    Private Function BuildModelJson(Optional resetHidden As Boolean = False) As Object
        ' Tính offset để gốc tọa độ (X=0, Y=0) nằm ở giao điểm trục Grid đầu tiên
        Dim _baseX As Double = 0
        Dim _baseY As Double = 0
        ' The grid-line offset comes from the X-type line with the lowest Position and the non-X
        ' line with the lowest Position. With no grid lines, or none of one kind, that offset
        ' stays 0. For example, X lines at 1500 and 7500 give _baseX = 1500.
        If _grid.GridLines.Count > 0 Then
            Dim _firstXLine = _grid.GridLines.Where(Function(g) g.IsXType) _
                                 .OrderBy(Function(g) g.Position) _
                                 .FirstOrDefault()
            Dim _firstYLine = _grid.GridLines.Where(Function(g) Not g.IsXType) _
                                 .OrderBy(Function(g) g.Position) _
                                 .FirstOrDefault()
            If _firstXLine IsNot Nothing Then
                _baseX = _firstXLine.Position
            End If
            If _firstYLine IsNot Nothing Then
                _baseY = _firstYLine.Position
            End If
        End If
        ' Only gridLines are shifted by the offset. Axes, members and slab cells are sent with
        ' their stored values.
        Dim jsonAxesX = _grid.AxesX.Select(Function(a) AxisToJson(a)).ToList()
        Dim jsonAxesY = _grid.AxesY.Select(Function(a) AxisToJson(a)).ToList()
        Dim jsonAxesZ = _grid.AxesZ.Select(Function(a) AxisToJsonZ(a)).ToList()
        ' Inactive members and slab cells are left out of the object rather than sent with a flag,
        ' so every member here carries isActive = True.
        Dim jsonMembers = _members.Members.Where(Function(m) m.IsActive).Select(Function(m) MemberToJson(m)).ToList()
        Dim jsonSlabCells = _slabCells.Cells.Where(Function(c) c.IsActive).Select(Function(c) SlabCellToJson(c)).ToList()

        ' Trả về object: trục X/Y/Z, member, sàn, lưới trục (đã trừ offset), móng, resetHidden
        Return New With {
            .axesX = jsonAxesX,
            .axesY = jsonAxesY,
            .axesZ = jsonAxesZ,
            .members = jsonMembers,
            .slabCells = jsonSlabCells,
            .gridLines = _grid.GridLines.Select(Function(g) GridLineToJson(g, _baseX, _baseY)).ToList(),
            .foundations = FoundationsToJson().ToList(),
            .resetHidden = resetHidden
        }
    End Function

    '═══════════════════════════════════════════════════════════════════════════════
    '  MÓNG 3D HELPERS
    '═══════════════════════════════════════════════════════════════════════════════
    ''' <summary>Chuyển _foundations + _hiddenFoundations thành JSON cho WebView</summary>
    Private Function FoundationsToJson() As IEnumerable(Of Object)
        ' processedKeys makes sure each foundation key yields at most one entry, whatever the
        ' number of column members that share it.
        Dim result As New List(Of Object)
        Dim processedKeys As New HashSet(Of String)
        ' Đếm số cột oblique để đặt tên duy nhất
        Dim obliqueCounter As Integer = 0
        ' Every member is scanned, and anything that is not an active Column is skipped.
        For Each _mcap In _members.Members
            If _mcap.Type <> KHUNG_BTCT_3D.MemberType.Column Then Continue For
            Dim _isActiveCap As Boolean = _mcap.IsActive
            If Not _isActiveCap Then Continue For
            Dim key As String
            ' Columns placed by absolute position are keyed by their start point, with each
            ' coordinate rounded by CInt. For example, (1200.4, 3000.6) gives "OBL:1200_3001". Two
            ' such columns that round to the same integers share one foundation.
            If _mcap.UseAbsolutePos Then
                key = "OBL:" & CInt(_mcap.PosX1) & "_" & CInt(_mcap.PosY1)
            Else
                ' Axis-placed columns are keyed as AxisIdEnd, a hyphen, then AxisIdStart. Every
                ' storey's column at the same pair of axes maps to the same key.
                key = _mcap.AxisIdEnd & "-" & _mcap.AxisIdStart
            End If
            ' The first column seen with a key wins, and later columns with that key (for example
            ' on upper storeys) add nothing.
            If processedKeys.Contains(key) Then Continue For
            ' The key is recorded before the hidden check, so a hidden key is skipped once and
            ' never looked at again.
            processedKeys.Add(key)
            ' Per-key hide
            If _hiddenFoundations.Contains(key) Then Continue For
            ' Chỉ đếm khi móng bắt đầu bằng OBL:
            If key.StartsWith("OBL:") Then obliqueCounter += 1
            ' obliqueCounter counts only visible "OBL:" keys, so hidden oblique foundations take
            ' no number in the display sequence.
            Dim sttNum As String = GetFoundationDisplayName(key, obliqueCounter)
            Dim fDesign As KHUNG_BTCT_3D.PilecapDesignData = Nothing
            ' A key with no saved design still gets an entry built from a default
            ' PilecapDesignData. The isDesigned field tells the two cases apart.
            If Not _foundations.TryGetValue(key, fDesign) Then
                fDesign = New KHUNG_BTCT_3D.PilecapDesignData()
            End If
            ' Tọa độ cột lấy từ ColX/ColY/ColCx/ColCy, ưu tiên cột đầu tiên trong Columns
            Dim ccx = fDesign.ColCx : Dim ccy = fDesign.ColCy
            Dim ccxp = fDesign.ColX : Dim ccy2 = fDesign.ColY
            ' When the design holds a non-empty Columns list, its first column's size and position
            ' replace ColCx/ColCy/ColX/ColY.
            If fDesign.Columns IsNot Nothing AndAlso fDesign.Columns.Count > 0 Then
                Dim _cd = fDesign.Columns(0)
                ccx = _cd.Cx : ccy = _cd.Cy : ccxp = _cd.X : ccy2 = _cd.Y
            End If
            result.Add(New With {
                .colKey = key,
                .displayName = sttNum,
                .lx = fDesign.Lx, .ly = fDesign.Ly,
                .h = fDesign.H,
                .lx1 = fDesign.Lx1, .ly1 = fDesign.Ly1,
                .hCoCot = fDesign.HCoCot, .soCanh = fDesign.SoCanh, .phuongVe = fDesign.PhuongVe,
                .colCx = ccx, .colCy = ccy, .colX = ccxp, .colY = ccy2,
                .isDesigned = _foundations.ContainsKey(key)
            })
        Next
        Return result
    End Function

    ''' <summary>
    ''' The plan axes carry only identity, spacing and coordinate. Beam sections stored on the axis
    ''' are not sent.
    ''' </summary>
    Private Function AxisToJson(a As KHUNG_BTCT_3D.GridAxis) As Object
        Return New With {.id = a.Id, .name = a.Name, .spacing = a.Spacing, .coordinate = a.Coordinate}
    End Function

    ''' <summary>
    ''' Storey axes add the storey-height, top-extension and slab fields that plan axes leave out.
    ''' </summary>
    Private Function AxisToJsonZ(a As KHUNG_BTCT_3D.GridAxis) As Object
        Return New With {.id = a.Id, .name = a.Name, .spacing = a.Spacing,
                         .coordinate = a.Coordinate, .storyHeight = a.StoryHeight,
                         .topExtension = a.TopExtension, .slabThickness = a.SlabThickness,
                         .slabOffset = a.SlabOffset
                        }
    End Function

    ''' <summary>
    ''' Type is sent as the enum name text rather than its number. Both the axis-based and the
    ''' absolute-position fields are always included, whatever UseAbsolutePos holds.
    ''' </summary>
    Private Function MemberToJson(m As KHUNG_BTCT_3D.Member) As Object
        Return New With {.id = m.Id, .name = m.Name, .type = m.Type.ToString(),
                         .b = m.B, .h = m.H, .offsetB1 = m.OffsetB1, .offsetB1y = m.OffsetB1y,
                         .storyId = m.StoryId, .axisIdStart = m.AxisIdStart, .axisIdEnd = m.AxisIdEnd,
                         .axisIdPerp = m.AxisIdPerp, .isActive = m.IsActive, .useAbsolutePos = m.UseAbsolutePos,
                         .posX1 = m.PosX1, .posY1 = m.PosY1, .posX2 = m.PosX2, .posY2 = m.PosY2
                        }
    End Function

    Private Function SlabCellToJson(c As KHUNG_BTCT_3D.SlabCell) As Object
        Return New With {.id = c.Id, .name = c.Name, .storyId = c.StoryId,
                         .belowStoryId = c.BelowStoryId, .axisX1Id = c.AxisX1Id, .axisY1Id = c.AxisY1Id,
                         .thickness = c.Thickness, .slabOffset = c.SlabOffset, .polyX = c.PolyX, .polyY = c.PolyY
                        }
    End Function

    ''' <summary>
    ''' Only the endpoints are shifted, and position keeps its raw value. With baseX = 1500, a line
    ''' with X1 = 7500 is sent as x1 = 6000 but position = 7500.
    ''' </summary>
    Private Function GridLineToJson(g As KHUNG_BTCT_3D.GridLine, Optional baseX As Double = 0, Optional baseY As Double = 0) As Object
        Return New With {.id = g.Id, .name = g.Name,
                         .x1 = g.X1 - baseX, .y1 = g.Y1 - baseY, .x2 = g.X2 - baseX, .y2 = g.Y2 - baseY,
                         .isXType = g.IsXType, .position = g.Position
                        }
    End Function

#Region "Button và click của bảng Axis"
    '═══════════════════════════════════════════════════════════════════════════════
    '  GRID AXIS SYSTEM
    '═══════════════════════════════════════════════════════════════════════════════
    Private Sub btnXAdd_Click(sender As Object, e As RoutedEventArgs)
        Dim _xSpacing As Double = 0
        ' A spacing that fails to parse, or is zero or negative, stops the add before anything
        ' changes.
        If Not Double.TryParse(txt_Xspacing.Text, _xSpacing) OrElse _xSpacing <= 0 Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        ' A blank name box falls back to the grid's next automatic X name.
        Dim _xName As String = If((txt_Xname.Text.Trim() <> ""), txt_Xname.Text.Trim(), _grid.NextAxisXName())
        ' Names are compared with plain equality, so "a" and "A" count as different axes.
        If _grid.AxesX.Any(Function(a_) a_.Name = _xName) Then
            MessageBox.Show("Trục Y '" & _xName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        ' CDblSafe falls back to 300×500 when the beam-size boxes cannot be read.
        Dim baxis As New KHUNG_BTCT_3D.GridAxis With {
            .Spacing = _xSpacing, .Name = _xName,
            .SectionB = CDblSafe(txt_XBeamB.Text, 300), .SectionH = CDblSafe(txt_XBeamH.Text, 500)
        }
        ' Id is set equal to Name, so an axis's Id changes whenever it is renamed.
        baxis.Id = baxis.Name
        _grid.AxesX.Add(baxis)
        ' Clearing the edit target means Edit needs a fresh selection after an add.
        _editingAxisX = Nothing
        ' The new axis is appended at the end, and coordinates are recomputed before members are
        ' regenerated, so the members are built from the updated list.
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshAxisXGrid()
        txt_Xname.Text = ""
        AutoGenerateMembers() : Send3DModel(False)
    End Sub

    Private Sub btnXEdit_Click(sender As Object, e As RoutedEventArgs)
        '  Chỉnh sửa tên trục đang được chọn trong datagridX (người dùng bấm chọn mới dc)
        If _editingAxisX Is Nothing Then SetStatus("Chọn một trục trong danh sách trước khi sửa.") : Return
        Dim _xSpacing As Double = 0
        ' Zero or negative spacing is accepted only for the first axis (index 0), whose spacing
        ' box shows "0" and is disabled. For example, 0 passes for the first axis but is rejected
        ' for the second. Text that fails to parse is rejected for any axis.
        If Not Double.TryParse(txt_Xspacing.Text, _xSpacing) OrElse (_xSpacing <= 0 AndAlso _grid.AxesX.IndexOf(_editingAxisX) <> 0) Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        Dim _newXName As String = txt_Xname.Text.Trim()
        ' The axis being edited is left out of the duplicate check, so saving under its current
        ' name passes. A blank name keeps the existing one.
        If _newXName <> "" AndAlso _grid.AxesX.Any(Function(a_) a_ IsNot _editingAxisX AndAlso a_.Name = _newXName) Then
            MessageBox.Show("Trục Y '" & _newXName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        _editingAxisX.Spacing = _xSpacing
        _editingAxisX.Name = If((_newXName = ""), _editingAxisX.Name, _newXName)
        _editingAxisX.SectionB = CDblSafe(txt_XBeamB.Text, 300)
        _editingAxisX.SectionH = CDblSafe(txt_XBeamH.Text, 500)
        ' Id follows the possibly new name, just as it does when adding.
        _editingAxisX.Id = _editingAxisX.Name
        ' Giữ reference đến item đang sửa trước khi reset
        Dim _editItem = _editingAxisX
        ' The name is captured in a local so the status text does not read _editingAxisX after the
        ' refresh. dgX_SelectionChanged sets that field to Nothing whenever the grid's selection
        ' clears.
        Dim _savedName = _editItem.Name
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshAxisXGrid()
        AutoGenerateMembers() : Send3DModel(False)
        SetStatus("✓ Đã lưu trục Y: " & _savedName)
    End Sub

    Private Sub btnXDel_Click(sender As Object, e As RoutedEventArgs)
        '  Xóa trục đang được chọn trong datagridX (người dùng chọn dòng)
        Dim _selItem = TryCast(dgX.SelectedItem, KHUNG_BTCT_3D.GridAxis)
        ' With no row selected, the button does nothing and shows no message.
        If _selItem Is Nothing Then Return
        If MessageBox.Show("Xóa trục " & _selItem.Name & "?",
                           "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        ' The remaining axes keep their stored spacings, and their coordinates are rebuilt from
        ' the shortened list.
        _grid.AxesX.Remove(_selItem)
        _grid.RecalcCoordinates(_grid.AxesX)
        RefreshAxisXGrid()
        AutoGenerateMembers() : Send3DModel(False)
    End Sub

    Private Sub btnXDelAll_Click(sender As Object, e As RoutedEventArgs)
        '  Xóa toàn bộ trục trong datagridX
        If MessageBox.Show("Xóa toàn bộ trục Y?",
                           "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Warning) <> MessageBoxResult.Yes Then Return
        ' With the list empty there is nothing to recompute, so only the grid, members and 3D view
        ' are refreshed.
        _grid.AxesX.Clear()
        RefreshAxisXGrid()
        AutoGenerateMembers() : Send3DModel(False)
    End Sub

    Private Sub btnXFromCAD_Click(sender As Object, e As RoutedEventArgs)
        '  Lấy toạ độ từ AutoCAD để tạo trục  (Y Tọa độ Y chung = 1 trục dọc)
        PushUndo()
        ' SYS_GET_OUT is cleared before the window hides, so only a cancel in this pick makes the
        ' handler return below.
        SYS_GET_OUT = False
        Me.Hide()
        Dim tplst As ArrayList
        tplst = Get_Point_Array("Chọn điểm trên các trục X (sang phải — A,B,C): ")
        Me.Show()
        If SYS_GET_OUT Then Return
        ' A single point cannot define spacing, so at least two points are required. The existing
        ' axes are untouched when this check fails.
        If tplst.Count < 2 Then
            MessageBox.Show("Cần chọn ít nhất 2 điểm!", "Thông báo",
                           MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        Dim _distinctCoords As New List(Of Double)
        For Each pt As Point3d In tplst
            ' Each picked Y is rounded, and kept only if no kept value lies within 1 of it. For
            ' example, picks at Y = 0.4, 6000.2 and 5999.6 round to 0, 6000 and 6000, leaving 0
            ' and 6000.
            Dim _c = Math.Round(pt.Y)   ' Y tọa độ chung → 1 trục dọc
            If Not _distinctCoords.Any(Function(v) Math.Abs(v - _c) <= 1) Then
                _distinctCoords.Add(_c)
            End If
        Next
        ' Sorting ascending makes the smallest value the origin. Values 1000, 7000 and 13500 give
        ' spacings 0, 6000, 6500 and coordinates 0, 6000, 12500.
        _distinctCoords.Sort()
        ' The picked axes replace every existing X axis rather than being merged with them.
        _grid.AxesX.Clear()
        Dim _originX As Double = _distinctCoords(0)
        For _i As Integer = 0 To _distinctCoords.Count - 1
            Dim baxis As New KHUNG_BTCT_3D.GridAxis
            ' Names come from NextAxisXName after the Clear, and each new axis gets the next one.
            baxis.Id = _grid.NextAxisXName()
            baxis.Name = baxis.Id
            baxis.Spacing = If(_i = 0, 0, _distinctCoords(_i) - _distinctCoords(_i - 1))
            baxis.Coordinate = _distinctCoords(_i) - _originX
            ' Axes taken from CAD get a fixed 300×500 beam section and ignore the section text
            ' boxes.
            baxis.SectionB = 300 : baxis.SectionH = 500
            _grid.AxesX.Add(baxis)
        Next
        _grid.RecalcCoordinates(_grid.AxesX)
        AutoGenerateMembers()
        ' RefreshAllGrids is used here, not RefreshAxisXGrid, because members are regenerated from
        ' an entirely new axis list.
        RefreshAllGrids()
        Send3DModel(True)  ' reset hidden khi lấy trục từ CAD mới
        SetStatus("✓ Đã lấy " & _distinctCoords.Count & " trục X từ AutoCAD")
    End Sub

    Private Sub dgX_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgX.SelectionChanged
        '  Lấy dữ liệu trục đang được chọn trong datagridX (mỗi lần người dùng thay đổi lựa chọn trên datagridX)
        Dim _selXY = TryCast(dgX.SelectedItem, KHUNG_BTCT_3D.GridAxis)
        ' The selected axis becomes the Edit target, and its values fill the input boxes.
        If _selXY IsNot Nothing Then
            _editingAxisX = _selXY
            Dim _isFirstAxis As Boolean = (_grid.AxesX.IndexOf(_selXY) = 0)
            ' The first axis shows spacing "0" with its box locked, which matches the first-axis
            ' exception in btnXEdit_Click.
            txt_Xspacing.Text = If(_isFirstAxis, "0", _selXY.Spacing.ToString())
            txt_Xspacing.IsEnabled = Not _isFirstAxis
            txt_Xname.Text = _selXY.Name
            txt_XBeamB.Text = _selXY.SectionB.ToString()
            txt_XBeamH.Text = _selXY.SectionH.ToString()
        Else
            ' With the selection cleared, Edit is disabled and the spacing box reopens so a new
            ' axis can be added.
            _editingAxisX = Nothing
            txt_Xspacing.IsEnabled = True
        End If
    End Sub
#End Region

#Region "Button và click của bảng Axis Y"
    Private Sub btnYAdd_Click(sender As Object, e As RoutedEventArgs)
        Dim _ySpacing As Double = 0
        ' Same validation as the X table: the spacing must parse and be greater than zero.
        If Not Double.TryParse(txt_Yspacing.Text, _ySpacing) OrElse _ySpacing <= 0 Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        ' A blank name falls back to the grid's next automatic Y name.
        Dim _yName As String = If((txt_Yname.Text.Trim() <> ""), txt_Yname.Text.Trim(), _grid.NextAxisYName())
        If _grid.AxesY.Any(Function(a_) a_.Name = _yName) Then
            MessageBox.Show("Trục X '" & _yName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        ' The default beam section is 300×500 when the size boxes cannot be read.
        Dim baxis As New KHUNG_BTCT_3D.GridAxis With {
            .Spacing = _ySpacing, .Name = _yName,
            .SectionB = CDblSafe(txt_YBeamB.Text, 300), .SectionH = CDblSafe(txt_YBeamH.Text, 500)
        }
        baxis.Id = baxis.Name
        _grid.AxesY.Add(baxis)
        ' Clearing the edit target means Edit needs a new selection from dgY.
        _editingAxisY = Nothing
        ' Coordinates are recomputed before AutoGenerateMembers, so the new axis is included in
        ' member generation.
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshAxisYGrid()
        txt_Yname.Text = ""
        AutoGenerateMembers() : Send3DModel(False)
    End Sub

    Private Sub btnYEdit_Click(sender As Object, e As RoutedEventArgs)
        '  Chỉnh sửa tên trục đang được chọn trong datagridY (người dùng bấm chọn mới dc)
        If _editingAxisY Is Nothing Then SetStatus("Chọn một trục trong danh sách trước khi sửa.") : Return
        Dim _ySpacing As Double = 0
        ' Zero or negative spacing is allowed only for the first Y axis, whose box is locked at
        ' "0".
        If Not Double.TryParse(txt_Yspacing.Text, _ySpacing) OrElse (_ySpacing <= 0 AndAlso _grid.AxesY.IndexOf(_editingAxisY) <> 0) Then
            MessageBox.Show("Nhập khoảng cách trục hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        Dim _newYName As String = txt_Yname.Text.Trim()
        ' The axis itself is left out of the duplicate-name check, and a blank name keeps the
        ' current one.
        If _newYName <> "" AndAlso _grid.AxesY.Any(Function(a_) a_ IsNot _editingAxisY AndAlso a_.Name = _newYName) Then
            MessageBox.Show("Trục X '" & _newYName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        _editingAxisY.Spacing = _ySpacing
        _editingAxisY.Name = If((_newYName = ""), _editingAxisY.Name, _newYName)
        _editingAxisY.SectionB = CDblSafe(txt_YBeamB.Text, 300)
        _editingAxisY.SectionH = CDblSafe(txt_YBeamH.Text, 500)
        ' Id is set to the name again, as in the add path.
        _editingAxisY.Id = _editingAxisY.Name
        ' Giữ reference đến item đang sửa trước khi reset
        Dim _editItem = _editingAxisY
        ' The name is read into a local before the refresh, since dgY_SelectionChanged may reset
        ' _editingAxisY to Nothing.
        Dim _savedName = _editItem.Name
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshAxisYGrid()
        AutoGenerateMembers() : Send3DModel(False)
        SetStatus("✓ Đã lưu trục X: " & _savedName)
    End Sub

    Private Sub btnYDel_Click(sender As Object, e As RoutedEventArgs)
        '  Xóa trục đang được chọn trong datagridY (người dùng chọn dòng)
        Dim _selItem = TryCast(dgY.SelectedItem, KHUNG_BTCT_3D.GridAxis)
        ' With no selected row, the button returns silently.
        If _selItem Is Nothing Then Return
        If MessageBox.Show("Xóa trục " & _selItem.Name & "?",
                           "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        _grid.AxesY.Remove(_selItem)
        _grid.RecalcCoordinates(_grid.AxesY)
        RefreshAxisYGrid()
        AutoGenerateMembers() : Send3DModel(False)
    End Sub

    Private Sub btnYDelAll_Click(sender As Object, e As RoutedEventArgs)
        '  Xóa toàn bộ trục trong datagridY
        If MessageBox.Show("Xóa toàn bộ trục X?",
                           "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Warning) <> MessageBoxResult.Yes Then Return
        ' With no axes left, no coordinate recompute is done before members are regenerated.
        _grid.AxesY.Clear()
        RefreshAxisYGrid()
        AutoGenerateMembers() : Send3DModel(False)
    End Sub

    Private Sub btnYFromCAD_Click(sender As Object, e As RoutedEventArgs)
        '  Lấy toạ độ từ AutoCAD để tạo trục Y    (X toạ độ chung = 1 trục ngang)
        PushUndo()
        SYS_GET_OUT = False
        Me.Hide()
        Dim _tpLst As ArrayList
        _tpLst = Get_Point_Array("Chọn điểm trên các trục Y (vào trong — 1,2,3): ")
        Me.Show()
        ' A cancelled pick leaves the Y axes unchanged.
        If SYS_GET_OUT Then Return
        If _tpLst.Count < 2 Then
            MessageBox.Show("Cần chọn ít nhất 2 điểm!", "Thông báo",
                           MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        Dim _distinctCoords As New List(Of Double)
        For Each pt As Point3d In _tpLst
            ' This import reads each point's X value, where the X import reads Y. Points whose
            ' rounded values lie within 1 of each other are merged.
            Dim c = Math.Round(pt.X)
            If Not _distinctCoords.Any(Function(v) Math.Abs(v - c) <= 1) Then
                _distinctCoords.Add(c)
            End If
        Next
        ' After sorting, each spacing is the gap to the previous value, and each coordinate is
        ' measured from the smallest value.
        _distinctCoords.Sort()
        ' The picked axes replace every existing Y axis.
        _grid.AxesY.Clear()
        Dim _originY As Double = _distinctCoords(0)
        For _i As Integer = 0 To _distinctCoords.Count - 1
            Dim baxis As New KHUNG_BTCT_3D.GridAxis
            baxis.Id = _grid.NextAxisYName()
            baxis.Name = baxis.Id
            baxis.Spacing = If(_i = 0, 0, _distinctCoords(_i) - _distinctCoords(_i - 1))
            baxis.Coordinate = _distinctCoords(_i) - _originY
            ' Y axes taken from CAD get a 200×500 section, unlike the 300×500 used by the X import
            ' and by manual adds.
            baxis.SectionB = 200 : baxis.SectionH = 500
            _grid.AxesY.Add(baxis)
        Next
        _grid.RecalcCoordinates(_grid.AxesY)
        AutoGenerateMembers()
        RefreshAllGrids()
        ' True is passed here, while the manual edit handlers pass False.
        Send3DModel(True)  ' reset hidden khi lấy trục từ CAD mới
        SetStatus("✓ Đã lấy " & _distinctCoords.Count & " trục Y từ AutoCAD")
    End Sub

    Private Sub dgY_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgY.SelectionChanged
        '  Lấy dữ liệu trục đang được chọn trong datagridY (mỗi lần người dùng thay đổi lựa chọn trên datagridY)
        Dim _selXY = TryCast(dgY.SelectedItem, KHUNG_BTCT_3D.GridAxis)
        If _selXY IsNot Nothing Then
            _editingAxisY = _selXY
            ' The first Y axis is shown with spacing "0" and a locked box, matching
            ' btnYEdit_Click.
            Dim _isFirstAxisY As Boolean = (_grid.AxesY.IndexOf(_selXY) = 0)
            txt_Yspacing.Text = If(_isFirstAxisY, "0", _selXY.Spacing.ToString())
            txt_Yspacing.IsEnabled = Not _isFirstAxisY
            txt_Yname.Text = _selXY.Name
            txt_YBeamB.Text = _selXY.SectionB.ToString()
            txt_YBeamH.Text = _selXY.SectionH.ToString()
        Else
            ' With nothing selected, editing is cleared and the spacing box is enabled for adding.
            _editingAxisY = Nothing
            txt_Yspacing.IsEnabled = True
        End If
    End Sub
#End Region 'CÁC BUTTON & SEL TRONG BẢNG AXIS Y

#Region "Button và click của bảng Axis Z"
    Private Sub btnZAdd_Click(sender As Object, e As RoutedEventArgs)
        Dim _zSpacing As Double = 0
        ' The storey height must parse and be greater than zero.
        If Not Double.TryParse(txt_Zspacing.Text, _zSpacing) OrElse _zSpacing <= 0 Then
            MessageBox.Show("Nhập chiều cao tầng hợp lệ (mm).", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        ' A blank name falls back to the grid's next storey name, and duplicate names are
        ' rejected.
        Dim _zNewName As String = If((txt_Zname.Text.Trim() <> ""), txt_Zname.Text.Trim(), _grid.NextStoryName())
        If _grid.AxesZ.Any(Function(a_) a_.Name = _zNewName) Then
            MessageBox.Show("Tầng '" & _zNewName & "' đã tồn tại. Vui lòng đặt tên khác.", "Trùng tên", MessageBoxButton.OK, MessageBoxImage.Exclamation) : Return
        End If
        ' The entered height is stored as both Spacing and StoryHeight. Column size defaults to
        ' 300×300 and slab thickness to 120 when their boxes cannot be read.
        Dim baxis As New KHUNG_BTCT_3D.GridAxis With {
            .Spacing = _zSpacing, .StoryHeight = _zSpacing, .Name = _zNewName,
            .SectionB = CDblSafe(txt_ZColB.Text, 300), .SectionH = CDblSafe(txt_ZColH.Text, 300),
            .SlabThickness = CDblSafe(txt_SlabThick.Text, 120)
        }
        baxis.Id = baxis.Name
        _grid.AxesZ.Add(baxis)
        _editingAxisZ = Nothing
        ' Storeys use RecalcCoordinatesZ, not the plan-axis RecalcCoordinates.
        _grid.RecalcCoordinatesZ(_grid.AxesZ)
        RefreshAxisZGrid()
        ' The storey combo is refreshed as well, so the new storey can be chosen there.
        RefreshStoryCombo()
        txt_Zname.Text = ""
        AutoGenerateMembers() : Send3DModel(False)
    End Sub

#End Region

End Class
