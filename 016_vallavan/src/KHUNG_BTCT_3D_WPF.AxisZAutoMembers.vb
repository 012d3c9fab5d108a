' Handles the storey (Z axis) panel of the frame window and rebuilds the column, beam and slab
' model from the grid. Storeys can be edited from the text boxes, deleted, or replaced by levels
' picked in AutoCAD, and dgZ selection feeds the shared _editingAxisZ used by the edit button.
' Handlers that change _grid.AxesZ refresh the storey grid and combo, call AutoGenerateMembers,
' then Send3DModel. AutoGenerateMembers clears _members and _slabCells, regenerates them, and
' copies sizes, offsets and active flags back from old objects with the same Id, so generated Ids
' must stay stable between regenerations.
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows
Imports System.Windows.Controls
Imports vallavan.KHUNG_BTCT_3D


Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits Window

    ''' <summary>
    ''' Writes the text boxes back into the storey last selected in dgZ, keeping Spacing and
    ''' StoryHeight equal.
    ''' </summary>
    Private Sub btnZEdit_Click(sender As Object, e As RoutedEventArgs)
        If _editingAxisZ Is Nothing Then
            SetStatus("Chọn một tầng trong danh sách trước khi sửa.")
            Return
        End If

        Dim newSpacing As Double
        ' A parse failure, zero or a negative height stops here before anything on the storey is
        ' changed; TryParse reads the text in the current culture.
        If Not Double.TryParse(txt_Zspacing.Text, newSpacing) OrElse newSpacing <= 0 Then
            MessageBox.Show("Nhập chiều cao tầng hợp lệ (mm).",
                            "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        _editingAxisZ.Spacing = newSpacing
        _editingAxisZ.StoryHeight = newSpacing
        ' A blank or whitespace-only name keeps the storey's existing name.
        _editingAxisZ.Name = If(txt_Zname.Text.Trim() <> "", txt_Zname.Text.Trim(), _editingAxisZ.Name)

        _editingAxisZ.SectionB = CDblSafe(txt_ZColB.Text, 300)
        _editingAxisZ.SectionH = CDblSafe(txt_ZColH.Text, 300)
        _editingAxisZ.SlabThickness = CDblSafe(txt_SlabThick.Text, 120)

        ' Id follows Name, so renaming a storey changes the Ids built from it (C_<Id>_…,
        ' BX_/BY_<Id>_…, SL_…), and the next regeneration finds no old member or slab to copy
        ' properties from.
        _editingAxisZ.Id = _editingAxisZ.Name
        Dim oldZid As String = _editingAxisZ.Name  ' _editingAxisZ.Id đã = Name
        ' Elevations are recomputed from the new spacing before the model is regenerated, so
        ' members are built at the new levels.
        _grid.RecalcCoordinatesZ(_grid.AxesZ)

        RefreshAxisZGrid()
        RefreshStoryCombo()
        AutoGenerateMembers()
        Send3DModel(False)

        SetStatus($"✓ Đã lưu tầng: {oldZid}")
    End Sub

    ''' <summary>
    ''' Acts on the row selected in dgZ right now, not on _editingAxisZ, and changes nothing unless
    ''' the user answers Yes.
    ''' </summary>
    Private Sub btnZDel_Click(sender As Object, e As RoutedEventArgs)
        Dim axis As GridAxis = TryCast(dgZ.SelectedItem, GridAxis)
        If axis Is Nothing Then Return

        If MessageBox.Show("Xóa tầng " & axis.Name & "?", "Xác nhận",
            MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            _grid.AxesZ.Remove(axis)
            ' The remaining storeys get new elevations from their own spacings, so the storeys
            ' above a deleted one move down by its height.
            _grid.RecalcCoordinatesZ(_grid.AxesZ)
            RefreshAxisZGrid()
            RefreshStoryCombo()
            AutoGenerateMembers()
            Send3DModel(False)
        End If
    End Sub

    Private Sub btnZDelAll_Click(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show("Xóa toàn bộ tầng?", "Xác nhận",
            MessageBoxButton.YesNo, MessageBoxImage.Warning) = MessageBoxResult.Yes Then
            _grid.AxesZ.Clear()
            RefreshAxisZGrid()
            RefreshStoryCombo()
            AutoGenerateMembers()
            Send3DModel(False)
        End If
    End Sub

    ''' <summary>
    ''' PushUndo runs first so the storeys replaced below can be restored; the window is hidden
    ''' while points are picked in the drawing, and SYS_GET_OUT is reset so that a True value after
    ''' picking means nothing is changed.
    ''' </summary>
    Private Sub btnZFromCAD_Click(sender As Object, e As RoutedEventArgs)
        PushUndo()
        SYS_GET_OUT = False
        Me.Hide()

        Dim ptArr As ArrayList = Get_Point_Array(
            "Chọn điểm tại MẶT SÀN mỗi tầng — kể cả cao độ ±0 (chân cột). " &
            "N điểm → N-1 tầng: ")

        Me.Show()
        If SYS_GET_OUT Then Return

        ' This counts raw points. Distinct levels are checked again after rounding, so the
        ' storeys are kept if every point rounds to one level.
        If ptArr.Count < 2 Then
            MessageBox.Show("Cần chọn ít nhất 2 điểm (norlazo gồm cao độ ±0)!",
                            "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Lấy tọa độ Y, bỏ trùng
        Dim ys As New List(Of Double)
        For Each objPt In ptArr
            Dim p3 As Point3d = CType(objPt, Point3d)
            ' Levels come from the drawing Y coordinate, rounded to whole units; for example picks
            ' at Y 0.3, 3299.6, 3300.2 and 6600 round to 0, 3300, 3300 and 6600, the repeat is
            ' dropped, and two storeys of 3300 result.
            Dim rY = Math.Round(p3.Y, 0)
            If Not ys.Any(Function(v) Math.Abs(v - rY) < 0.5) Then  'check item nào trong list thỏa Math.Abs(v - rY) < 0.5 ko
                ys.Add(rY)
            End If
        Next
        ' Sorting makes every spacing positive whatever order the points were picked in.
        ys.Sort()
        If ys.Count < 2 Then
            MessageBox.Show("Cần chọn ít nhất 2 điểm (norlazo gồm cao độ ±0)!",
                            "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Tạo AxesZ
        _grid.AxesZ.Clear()
        For i = 0 To ys.Count - 2
            Dim sL As New GridAxis()
            sL.Id = _grid.NextStoryName()
            sL.Name = sL.Id
            ' Each storey's height is the gap to the next level up, so N distinct levels give N-1
            ' storeys and the top level creates no storey of its own.
            sL.Spacing = ys(i + 1) - ys(i)
            sL.StoryHeight = sL.Spacing
            sL.SectionB = 300 : sL.SectionH = 300
            sL.SlabThickness = 100
            _grid.AxesZ.Add(sL)
        Next
        _grid.RecalcCoordinatesZ(_grid.AxesZ)

        ' Regen
        AutoGenerateMembers()
        RefreshAllGrids()
        RefreshStoryCombo()
        Send3DModel(True)

        SetStatus($"✓ Đã lấy {_grid.AxesZ.Count} tầng từ AutoCAD")
    End Sub

    ''' <summary>
    ''' Clearing the selection also clears _editingAxisZ, so the edit button then only shows its
    ''' status message.
    ''' </summary>
    Private Sub dgZ_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgZ.SelectionChanged
        Dim ax As GridAxis = TryCast(dgZ.SelectedItem, GridAxis)
        If ax Is Nothing Then
            _editingAxisZ = Nothing
            Return
        End If
        _editingAxisZ = ax
        ' Values are written with ToString in the current culture, which the TryParse and CDblSafe
        ' calls in the edit handler read back.
        txt_Zspacing.Text = ax.Spacing.ToString()
        txt_Zname.Text = ax.Name
        txt_ZColB.Text = ax.SectionB.ToString()
        txt_ZColH.Text = ax.SectionH.ToString()
        txt_SlabThick.Text = ax.SlabThickness.ToString()

    End Sub

    Private Sub dgZ_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        If e.EditAction = DataGridEditAction.Commit Then
            ' During CellEditEnding the new value is not yet written to the bound GridAxis, so
            ' regeneration is queued on the dispatcher to run after the commit; a cancelled edit
            ' triggers nothing.
            Dispatcher.BeginInvoke(
                New Action(Sub()
                               AutoGenerateMembers()
                               Send3DModel(False)
                           End Sub))
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds all members and slabs. With AutoCAD grid lines it delegates to
    ''' AutoGenerateMembersFromGridLines; otherwise it builds every storey from the numeric X, Y and
    ''' Z axes. Both branches restore edited properties by Id, put back absolute-position members,
    ''' split slabs at freehand beams, and name each storey.
    ''' </summary>
    Private Sub AutoGenerateMembers()

        ' =====================================================
        ' NHÁNH 1: CÓ GRID TỪ AUTOCAD
        ' =====================================================
        If _grid.GridLines.Count > 0 Then
            ' On a duplicate Id the first member wins, and later ones are ignored when restoring.
            Dim oldMemById As New Dictionary(Of String, Member)
            For Each m In _members.Members
                If Not oldMemById.ContainsKey(m.Id) Then oldMemById(m.Id) = m
            Next

            ' Tách riêng beams FREE (chỉ nằm tại tầng Thượng & Mái).
            Dim offBeams = _members.Members.
            Where(Function(m) m.UseAbsolutePos AndAlso m.Id.StartsWith("FREE_")).ToList()
            ' The FREE_ absolute-position beams are copied out first, so clearing here does not
            ' lose them.
            _members.Members.Clear()

            Dim oldSlabById As New Dictionary(Of String, SlabCell)
            For Each s In _slabCells.Cells
                If Not oldSlabById.ContainsKey(s.Id) Then oldSlabById(s.Id) = s
            Next

            _slabCells.Cells.Clear()

            AutoGenerateMembersFromGridLines()

            ' Khôi phục thuộc tính Slab
            For Each s In _slabCells.Cells
                Dim old As SlabCell = Nothing
                ' A slab keeps its old thickness, offset and active flag only if it still sits
                ' over the same storey.
                If oldSlabById.TryGetValue(s.Id, old) AndAlso old.BelowStoryId = s.BelowStoryId Then
                    s.Thickness = old.Thickness
                    s.SlabOffset = old.SlabOffset

                    s.IsActive = old.IsActive
                End If
            Next

            ' Khôi phục thuộc tính Member (Cột/Dầm)
            For Each m In _members.Members
                Dim old As Member = Nothing
                ' Only B, H, the two offsets and IsActive come back; names are rebuilt by
                ' AssignNamesForStory below.
                If oldMemById.TryGetValue(m.Id, old) Then
                    m.B = old.B : m.H = old.H
                    m.OffsetB1 = old.OffsetB1 : m.OffsetB1y = old.OffsetB1y
                    m.IsActive = old.IsActive
                End If
            Next

            ' Gắn lại FREE beams (chỉ tồn tại tại Thượng/Mái, trong tọa độ tuyệt đối).
            _members.Members.AddRange(offBeams)

            ' ── Sàn cắt tại dầm tự do ────────────────────────────────────────────
            SubdivideSlabsByFreehandBeams()

            For Each ax In _grid.AxesZ
                AssignNamesForStory(ax)
            Next
            UpdateModelInfoLabel()

            Return
        End If

        ' =====================================================
        ' NHÁNH 2: LƯỚI SỐ BỊA
        '
        ' Thứ tự vòng lặp:
        '   For each TẦNG:
        '     1. CỘT: phủ khắp tất cả lưới giao
        '     2. DẦM N+S: MỌI nhịp X của mọi tầng
        '     3. DẦM E+W: MỌI nhịp Y của mọi tầng
        '   Sau đó SÀN: mọi ô lưới, 1 đối tượng / sàn
        '
        ' Ý nghĩa: mỗi tầng được xử lý đầy đủ (cột+dầmX+dầmY) rồi
        ' mới sang tầng kế. Đúng ý người dùng: "từng tầng đều đủ dầm+cột".
        ' =====================================================

        ' Lưu Members tọa độ tuyệt đối ra tạm để giữ lại sau re-generate.
        Dim bmb As List(Of Member) = (From m In _members.Members Where m.UseAbsolutePos).ToList()

        ' Lưu beam-member thủ công trước khi xóa.
        Dim oldMemById2 As New Dictionary(Of String, Member)
        ' Absolute-position members are indexed too, but they are re-added as the same objects, so
        ' only the generated members use this map.
        For Each m In _members.Members
            If Not oldMemById2.ContainsKey(m.Id) Then oldMemById2(m.Id) = m
        Next

        _members.Members.Clear()
        Dim oldSlabById2 As New Dictionary(Of String, SlabCell)
        For Each s In _slabCells.Cells
            If Not oldSlabById2.ContainsKey(s.Id) Then oldSlabById2(s.Id) = s
        Next
        _slabCells.Cells.Clear()

        Dim nZ As Integer = _grid.AxesZ.Count
        For zi = 0 To nZ - 1
            Dim axZ = _grid.AxesZ(zi)
            ' Beams carry the Id of the next storey up, or "Mái" for the top storey, while columns
            ' carry their own storey; with storeys T1, T2 and T3, T1's beams are tagged T2 and
            ' T3's beams are tagged Mái.
            Dim storyId As String = If(zi + 1 < nZ, _grid.AxesZ(zi + 1).Id, "Mái")

            ' ── 1. CỘT — phủ khắp tất cả lưới giao ──────────────────────
            For Each axX In _grid.AxesX
                For Each axY In _grid.AxesY
                    ' One column per X/Y intersection, with AxisIdStart holding the X axis Id and
                    ' AxisIdEnd the Y axis Id, and the offsets put the section centre on the
                    ' intersection.
                    _members.Members.Add(New Member() With {
                        .Id = "C_" & axZ.Id & "_" & axX.Id & "_" & axY.Id,
                        .Name = "",
                        .Type = MemberType.Column,
                        .B = axZ.SectionB, .H = axZ.SectionH,
                        .OffsetB1 = axZ.SectionB / 2, .OffsetB1y = axZ.SectionH / 2,
                        .StoryId = axZ.Id,
                        .AxisIdStart = axX.Id, .AxisIdEnd = axY.Id,
                        .IsActive = True
                    })
                Next
            Next


            ' ── 2. DẦM N+S: mọi nhịp X của tầng này ─────────────────────
            For Each axY In _grid.AxesY
                ' n X axes give n-1 spans per Y axis, and fewer than two X axes give none. The
                ' section comes from the start axis, falling back to 300×500 when a size is zero
                ' or negative; OffsetB1y is not set.
                For xi = 0 To _grid.AxesX.Count - 2
                    Dim x1 = _grid.AxesX(xi)
                    _members.Members.Add(New Member() With {
                        .Id = "BX_" & axZ.Id & "_" & x1.Id & "_" & axY.Id,
                        .Name = "", .Type = MemberType.Beam,
                        .B = If(x1.SectionB > 0, x1.SectionB, 300),
                        .H = If(x1.SectionH > 0, x1.SectionH, 500),
                        .OffsetB1 = If(x1.SectionB > 0, x1.SectionB, 300) / 2,
                        .StoryId = storyId, .AxisIdStart = x1.Id,
                        .AxisIdEnd = _grid.AxesX(xi + 1).Id, .AxisIdPerp = axY.Id,
                        .IsActive = True
                    })
                Next
            Next

            ' ── 3. DẦM E+W: mọi nhịp Y của tầng này ─────────────────────
            For Each axX In _grid.AxesX
                ' Mirrors the X-span loop with the axes swapped, so AxisIdPerp here holds the X
                ' axis the beam runs along.
                For yi = 0 To _grid.AxesY.Count - 2
                    Dim y1 = _grid.AxesY(yi)
                    _members.Members.Add(New Member() With {
                        .Id = "BY_" & axZ.Id & "_" & axX.Id & "_" & y1.Id,
                        .Name = "", .Type = MemberType.Beam,
                        .B = If(y1.SectionB > 0, y1.SectionB, 300),
                        .H = If(y1.SectionH > 0, y1.SectionH, 500),
                        .OffsetB1 = If(y1.SectionB > 0, y1.SectionB, 300) / 2,
                        .StoryId = storyId, .AxisIdStart = y1.Id,
                        .AxisIdEnd = _grid.AxesY(yi + 1).Id, .AxisIdPerp = axX.Id,
                        .IsActive = True
                    })
                Next


            Next
        Next

        ' ── 4. SÀN — mọi ô lưới, 1 đối tượng / sàn ──────────────────────
        For zi = 0 To nZ - 1
            Dim axZ = _grid.AxesZ(zi)
            ' The slab's StoryId is the storey above, matching the beam tag, and BelowStoryId is
            ' the storey it spans; thickness falls back to 100 when the storey has none.
            Dim belowId As String = If(zi + 1 < nZ, _grid.AxesZ(zi + 1).Id, "Mái")
            For xi = 0 To _grid.AxesX.Count - 2
                For yi = 0 To _grid.AxesY.Count - 2
                    Dim x1 = _grid.AxesX(xi)
                    Dim y1 = _grid.AxesY(yi)
                    ' One slab per grid cell: 4 X axes and 3 Y axes give 3×2 = 6 slabs per storey.
                    _slabCells.Cells.Add(New SlabCell() With {
                        .Id = "SL_" & belowId & "_" & x1.Id & "_" & y1.Id,
                        .StoryId = belowId,
                        .BelowStoryId = axZ.Id,
                        .AxisX1Id = x1.Id, .AxisY1Id = y1.Id,
                        .Thickness = If(axZ.SlabThickness > 0, axZ.SlabThickness, 100),
                        .SlabOffset = axZ.SlabOffset,  ' giá trị thô
                        .IsActive = True
                    })
                Next
            Next
        Next
        ' Khôi phục thuộc tính Slab sau re-generate.
        For Each s In _slabCells.Cells
            Dim old As SlabCell = Nothing
            ' Thickness, offset and active state carry over, as in the grid-lines branch.
            If oldSlabById2.TryGetValue(s.Id, old) AndAlso old.BelowStoryId = s.BelowStoryId Then
                s.Thickness = old.Thickness
                s.SlabOffset = old.SlabOffset
                s.IsActive = old.IsActive
            End If
        Next

        For Each m In _members.Members
            Dim old As Member = Nothing
            ' Same restore as the grid-lines branch, matched on the generated Id only.
            If oldMemById2.TryGetValue(m.Id, old) Then
                m.B = old.B : m.H = old.H
                m.OffsetB1 = old.OffsetB1 : m.OffsetB1y = old.OffsetB1y
                m.IsActive = old.IsActive
            End If
        Next

        ' Gắn lại Members tọa độ tuyệt đối.
        _members.Members.AddRange(bmb)

        ' ── Sàn cắt tại dầm tự do ────────────────────────────────────────────
        SubdivideSlabsByFreehandBeams()

        For Each ax In _grid.AxesZ
            AssignNamesForStory(ax)
        Next

        ' Active roof beams are sorted by Id, and each distinct B|H pair is numbered by first
        ' appearance; sizes 300|500, 220|400, 300|500 become DM-1, DM-2, DM-1, overwriting names
        ' set by AssignNamesForStory.
        Dim secNames As New Dictionary(Of String, Integer)
        Dim secCounter As Integer = 0
        For Each m In _members.Members.
        Where(Function(mb) mb.IsActive AndAlso mb.StoryId = "Mái" AndAlso
                  mb.Type = MemberType.Beam).
        OrderBy(Function(mb) mb.Id)
            Dim key As String = $"{m.B}|{m.H}"
            If Not secNames.ContainsKey(key) Then
                secCounter += 1
                secNames(key) = secCounter
            End If
            m.Name = "DM-" & secNames(key)
        Next

        ' Runs last so the label counts the final member and slab lists, including the restored
        ' absolute-position members.
        UpdateModelInfoLabel()

    End Sub

End Class
