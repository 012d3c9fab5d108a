Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window


#Region "Tab Z - EDIT (Sửa tầng đang chọn)"
    ''' <summary>
    ''' Any positive height is accepted, and an empty name keeps the current one. Id is then set
    ''' from the name. Generated member and slab Ids embed the story Id, so a rename changes them.
    ''' </summary>
    Private Sub btnZEdit_Click(sender As Object, e As RoutedEventArgs)
        If _editingAxisZ Is Nothing Then
            SetStatus("Chọn một tầng trong danh sách trước khi sửa.") : Return
        End If
        Dim newHeight As Double = 0
        If Not Double.TryParse(txt_Zspacing.Text, newHeight) OrElse newHeight <= 0 Then
            System.Windows.MessageBox.Show("Nhập chiều cao tầng hợp lệ (mm).", "Thông báo", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            Return
        End If
        ' Spacing and StoryHeight are always set to the same value for a story.
        _editingAxisZ.Spacing = newHeight
        _editingAxisZ.StoryHeight = newHeight
        Dim storyName = If(txt_Zname.Text.Trim() <> "", txt_Zname.Text.Trim(), _editingAxisZ.Name)
        _editingAxisZ.Name = storyName
        _editingAxisZ.SectionB = CDblSafe(txt_ZColB.Text, 300)
        _editingAxisZ.SectionH = CDblSafe(txt_ZColH.Text, 300)
        _editingAxisZ.SlabThickness = CDblSafe(txt_SlabThick.Text, 120)
        _editingAxisZ.Id = _editingAxisZ.Name
        ' The name is read before the refresh. dgZ_SelectionChanged sets _editingAxisZ to Nothing
        ' when the grid has no selected item.
        Dim savedStoryName = _editingAxisZ.Name
        ' Z coordinates must be recalculated before members are regenerated, since stories above
        ' the edited one move with its height.
        _grid.RecalcCoordinatesZ(_grid.AxesZ)
        RefreshAxisZGrid() : RefreshStoryCombo()
        AutoGenerateMembers() : Send3DModel(False)
        SetStatus($"✓ Đã lưu tầng: {savedStoryName}")
    End Sub
#End Region

#Region "Tab Z - DEL"
    ''' <summary>
    ''' This deletes the selected row, which can differ from the story loaded for editing.
    ''' </summary>
    Private Sub btnZDel_Click(sender As Object, e As RoutedEventArgs)
        Dim axis = TryCast(dgZ.SelectedItem, KHUNG_BTCT_3D.GridAxis)
        If axis Is Nothing Then Return
        If System.Windows.MessageBox.Show($"Xóa tầng {axis.Name}?", "Xác nhận",
                           System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question) = System.Windows.MessageBoxResult.Yes Then
            _grid.AxesZ.Remove(axis)
            _grid.RecalcCoordinatesZ(_grid.AxesZ)
            RefreshAxisZGrid() : RefreshStoryCombo()
            AutoGenerateMembers() : Send3DModel(False)
        End If
    End Sub
#End Region

#Region "Tab Z - ALL DEL"
    Private Sub btnZDelAll_Click(sender As Object, e As RoutedEventArgs)
        If System.Windows.MessageBox.Show("Xóa toàn bộ tầng?", "Xác nhận",
                           System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Warning) = System.Windows.MessageBoxResult.Yes Then
            ' With no stories, the manual branch generates no columns, beams or slabs and keeps
            ' only UseAbsolutePos members.
            _grid.AxesZ.Clear()
            RefreshAxisZGrid() : RefreshStoryCombo()
            AutoGenerateMembers() : Send3DModel(False)
        End If
    End Sub
#End Region

#Region "Tab Z - FROM CLICK (Lấy từ AutoCAD)"
    ' Chọn N điểm tại mặt sàn (kể cả cao độ ±0) → tạo N-1 tầng theo chênh cao độ giữa các điểm.
    Private Sub btnZFromCAD_Click(sender As Object, e As RoutedEventArgs)
        ' The undo point is pushed before the prompt, so it is recorded even if the pick is
        ' cancelled.
        PushUndo()
        ' The flag is reset so that a cancel left over from an earlier prompt does not end this
        ' one.
        SYS_GET_OUT = False
        ' The window is hidden so points can be picked in the drawing.
        Me.Hide()
        Dim pointArray As ArrayList = Get_Point_Array(
            "Chọn điểm tại MẶT SÀN mỗi tầng — kể cả cao độ ±0 (chân cột). " &
            "N điểm → N-1 tầng: ")
        Me.Show()
        If SYS_GET_OUT Then Return

        Dim lvls As New List(Of Double)()
        For Each obj In pointArray
            Dim pt As Point3d = CType(obj, Point3d)
            ' Levels come from Y, rounded, and duplicates are dropped. Picks at Y 0, 3300.4,
            ' 3299.6 and 6600 give levels 0, 3300 and 6600, which make two stories of 3300.
            Dim ko = Math.Round(pt.Y)
            If Not lvls.Any(Function(v) v = ko) Then lvls.Add(ko)
        Next
        ' Sorting makes pick order irrelevant and keeps every height positive.
        lvls.Sort()
        ' Distinct levels are checked, not picked points, so fewer than 2 points, or points that
        ' all round to one level, keep the stories as they are.
        If lvls.Count < 2 Then
            System.Windows.MessageBox.Show(
                "Cần chọn ít nhất 2 điểm (norlazo gồm cao độ ±0)!",
                "Thông báo", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            Return
        End If

        _grid.AxesZ.Clear()
        For i = 0 To lvls.Count - 2
            Dim newAxis As New KHUNG_BTCT_3D.GridAxis()
            ' Names are issued after Clear, so they restart from the grid's current state.
            newAxis.Id = _grid.NextStoryName()
            newAxis.Name = newAxis.Id
            newAxis.Spacing = lvls(i + 1) - lvls(i)
            newAxis.StoryHeight = newAxis.Spacing
            newAxis.SectionB = 300
            newAxis.SectionH = 300
            newAxis.SlabThickness = 100
            _grid.AxesZ.Add(newAxis)
        Next
        _grid.RecalcCoordinatesZ(_grid.AxesZ)
        AutoGenerateMembers() : RefreshAllGrids() : RefreshStoryCombo()
        Send3DModel(True)
        SetStatus($"✓ Đã lấy {_grid.AxesZ.Count} tầng từ AutoCAD")
    End Sub
#End Region

#Region "Tab Z - CELL EDIT / DG SELECTION"
    Private Sub dgZ_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgZ.SelectionChanged
        Dim axis = TryCast(dgZ.SelectedItem, KHUNG_BTCT_3D.GridAxis)
        If axis IsNot Nothing Then
            _editingAxisZ = axis
            txt_Zspacing.Text = axis.Spacing.ToString()
            txt_Zname.Text = axis.Name
            txt_ZColB.Text = axis.SectionB.ToString()
            txt_ZColH.Text = axis.SectionH.ToString()
            txt_SlabThick.Text = axis.SlabThickness.ToString()
        Else
            _editingAxisZ = Nothing
        End If
    End Sub

    ''' <summary>
    ''' CellEditEnding fires before the edited value reaches the bound item. Regeneration is
    ''' deferred through the dispatcher so it sees the committed value.
    ''' </summary>
    Private Sub dgZ_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        If e.EditAction = DataGridEditAction.Commit Then
            Dispatcher.BeginInvoke(Sub()
                                       AutoGenerateMembers()
                                       Send3DModel(False)
                                   End Sub)
        End If
    End Sub
#End Region

#Region "Auto Generate Members"

    ''' <summary>
    ''' Members and slab cells are rebuilt from scratch. Custom sizes survive only through a
    ''' matching Id, which encodes story and axes.
    ''' </summary>
    Private Sub AutoGenerateMembers()
        ' ── Chế độ GridLines: sinh thanh qua AutoGenerateMembersFromGridLines ──
        If _grid.GridLines.Count > 0 Then
            ' Lưu tiết diện dầm/cột hiện tại
            Dim prevMapGL As New Dictionary(Of String, KHUNG_BTCT_3D.Member)
            ' If Ids repeat, the first member wins.
            For Each h In _members.Members
                If Not prevMapGL.ContainsKey(h.Id) Then prevMapGL(h.Id) = h
            Next
            ' GIU THANH FREEHAND khi sinh lai
            ' (FREE_ BEAM = thanh tu ve, KHONG phai thanh chia lai khi sinh lai)
            Dim freeSavedML = _members.Members.
                Where(Function(m) m.UseAbsolutePos AndAlso m.Id.StartsWith("FREE_")).
                ToList()
            ' The snapshots hold the old objects, so their sizes stay readable after Clear.
            _members.Members.Clear()

            ' SÀN: lưu tiết diện ô sàn hiện tại
            Dim prevCellsMap As New Dictionary(Of String, KHUNG_BTCT_3D.SlabCell)
            For Each c In _slabCells.Cells
                If Not prevCellsMap.ContainsKey(c.Id) Then prevCellsMap(c.Id) = c
            Next
            _slabCells.Cells.Clear()

            ' TỰ ĐỘNG sinh dầm + sàn từ GridLine
            AutoGenerateMembersFromGridLines()

            ' Restore tiết diện sàn đã custom (chỉ SlabThickness/SlabOffset/IsActive, giữ geometry từ GridLines)
            For Each nc As KHUNG_BTCT_3D.SlabCell In _slabCells.Cells
                Dim prev As KHUNG_BTCT_3D.SlabCell = Nothing
                ' BelowStoryId must also match. After a story is deleted, a cell with the same Id
                ' over a different lower story starts from defaults.
                If prevCellsMap.TryGetValue(nc.Id, prev) AndAlso prev.BelowStoryId = nc.BelowStoryId Then
                    nc.Thickness = prev.Thickness
                    nc.SlabOffset = prev.SlabOffset
                    nc.IsActive = prev.IsActive
                End If
            Next

            ' Restore tiết diện dầm thường đã custom (chỉ B, H, OffsetB1 — không đụng geometry)
            For Each nm As KHUNG_BTCT_3D.Member In _members.Members
                ' Kept freehand members are added back after this loop, so it never overwrites
                ' them.
                Dim prev As KHUNG_BTCT_3D.Member = Nothing
                If prevMapGL.TryGetValue(nm.Id, prev) Then
                    nm.B = prev.B
                    nm.H = prev.H
                    nm.OffsetB1 = prev.OffsetB1
                    nm.OffsetB1y = prev.OffsetB1y
                    nm.IsActive = prev.IsActive
                End If
            Next

            ' GIU THANH FREEHAND (da luu TRUOC khi auto-gen xoa/khoi tao lai dam)
            _members.Members.AddRange(freeSavedML)
            ' TU DONG CHIA O SAN KHI DAM FREEHAND DI NGANG MIEN SAN
            SubdivideSlabsByFreehandBeams()
            ' Naming runs after freehand members are re-added and slabs are subdivided.
            For Each st In _grid.AxesZ
                AssignNamesForStory(st)
            Next
            UpdateModelInfoLabel()
            ' The grid-lines branch returns here and skips the DM-x roof naming below.
            Return
        End If

        ' ── NHÁNH THƯỜNG (Manual – không có GridLine) ───────────────────────
        ' Snapshot cột ABSOLUTE + DẦM thường + dầm chân móng + mặt sàn hiện tại
        Dim prevMap As New Dictionary(Of String, KHUNG_BTCT_3D.Member)
        For Each m In _members.Members
            If Not prevMap.ContainsKey(m.Id) Then prevMap(m.Id) = m
        Next
        ' GIU CO DOC: cot ABSOLUTE + dam chan mong (neo vao mong-coc)
        ' GIU THANH FREEHAND: thanh tu ve (FREE_ BEAM) KHONG bi xoa khi them/sua tang
        Dim savedAbsMembersML = _members.Members.
            Where(Function(m) m.UseAbsolutePos).
            ToList()
        _members.Members.Clear()

        Dim prevCellMapML As New Dictionary(Of String, KHUNG_BTCT_3D.SlabCell)
        For Each c In _slabCells.Cells
            If Not prevCellMapML.ContainsKey(c.Id) Then prevCellMapML(c.Id) = c
        Next
        _slabCells.Cells.Clear()

        Dim numStoriesML = _grid.AxesZ.Count

        For idxML = 0 To numStoriesML - 1
            Dim storyML = _grid.AxesZ(idxML)
            ' "Mái" names the level above the top story. Roof naming below matches this exact
            ' string.
            Dim nextStMLName = If(idxML + 1 < numStoriesML, _grid.AxesZ(idxML + 1).Id, "Mái")

            ' 1) CỘT tại mỗi giao điểm trục X-Y
            For Each ax In _grid.AxesX
                For Each ay In _grid.AxesY
                    ' For columns, AxisIdStart holds the X axis and AxisIdEnd holds the Y axis.
                    Dim cid = "C_" & storyML.Id & "_" & ax.Id & "_" & ay.Id
                    _members.Members.Add(New KHUNG_BTCT_3D.Member With {
                        .Id = cid, .Name = "", .Type = KHUNG_BTCT_3D.MemberType.Column,
                        .B = storyML.SectionB, .H = storyML.SectionH,
                        .OffsetB1 = storyML.SectionB / 2, .OffsetB1y = storyML.SectionH / 2,
                        .StoryId = storyML.Id, .AxisIdStart = ax.Id, .AxisIdEnd = ay.Id, .IsActive = True})
                Next
            Next

            ' 2) DẦM THEO PHƯƠNG X (BX_) trên mỗi trục Y
            For Each ay In _grid.AxesY
                ' N axes give N-1 spans per line. With fewer than two axes, no beams are made.
                For idx2 = 0 To _grid.AxesX.Count - 2
                    Dim a1b As KHUNG_BTCT_3D.GridAxis = _grid.AxesX(idx2)
                    _members.Members.Add(New KHUNG_BTCT_3D.Member With {
                        .Id = "BX_" & storyML.Id & "_" & a1b.Id & "_" & ay.Id, .Name = "", .Type = KHUNG_BTCT_3D.MemberType.Beam,
                        .B = If(a1b.SectionB > 0, a1b.SectionB, 300),
                        .H = If(a1b.SectionH > 0, a1b.SectionH, 500),
                        .OffsetB1 = If(a1b.SectionB > 0, a1b.SectionB, 300) / 2,
                        .StoryId = nextStMLName,
                        .AxisIdStart = a1b.Id,
                        .AxisIdEnd = _grid.AxesX(idx2 + 1).Id,
                        .AxisIdPerp = ay.Id,
                        .IsActive = True})
                Next
            Next

            ' 3) DẦM THEO PHƯƠNG Y (BY_) trên mỗi trục X
            For Each ax In _grid.AxesX
                For idx2 = 0 To _grid.AxesY.Count - 2
                    Dim a2b As KHUNG_BTCT_3D.GridAxis = _grid.AxesY(idx2)
                    _members.Members.Add(New KHUNG_BTCT_3D.Member With {
                        .Id = "BY_" & storyML.Id & "_" & ax.Id & "_" & a2b.Id, .Name = "", .Type = KHUNG_BTCT_3D.MemberType.Beam,
                        .B = If(a2b.SectionB > 0, a2b.SectionB, 300),
                        .H = If(a2b.SectionH > 0, a2b.SectionH, 500),
                        .OffsetB1 = If(a2b.SectionB > 0, a2b.SectionB, 300) / 2,
                        .StoryId = nextStMLName,
                        .AxisIdStart = a2b.Id,
                        .AxisIdEnd = _grid.AxesY(idx2 + 1).Id,
                        .AxisIdPerp = ax.Id,
                        .IsActive = True})
                Next
            Next
        Next

        ' ── 4) MẶT SÀN: tạo ô sàn – TRỌNG YẾU cho confirm 3D ──────────────────────
        ' Duyệt AxesZ (tầng), không phải storyList – để mỗi tầng có ô sàn riêng
        Dim numStoriesForSlab = _grid.AxesZ.Count
        For idxST = 0 To numStoriesForSlab - 1
            Dim storyST = _grid.AxesZ(idxST)
            Dim nextStNameForSlab = If(idxST + 1 < numStoriesForSlab, _grid.AxesZ(idxST + 1).Id, "Mái")

            For idxX = 0 To _grid.AxesX.Count - 2
                For idxY = 0 To _grid.AxesY.Count - 2
                    Dim axX = _grid.AxesX(idxX)
                    Dim axY = _grid.AxesY(idxY)
                    ' The Id uses the upper level, so each story's cells are distinct. Stories T1,
                    ' T2 and T3 give SL_T2_*, SL_T3_* and SL_Mái_*.
                    _slabCells.Cells.Add(New KHUNG_BTCT_3D.SlabCell With {
                        .Id = "SL_" & nextStNameForSlab & "_" & axX.Id & "_" & axY.Id,
                        .StoryId = nextStNameForSlab,   ' Tầng TRÊN đang xét
                        .BelowStoryId = storyST.Id,      ' Tầng bên dưới ô sàn
                        .AxisX1Id = axX.Id, .AxisY1Id = axY.Id,
                        .Thickness = If(storyST.SlabThickness > 0, storyST.SlabThickness, 100.0),
                        .SlabOffset = storyST.SlabOffset,
                        .IsActive = True})
                Next
            Next
        Next

        ' Restore tiết diện sàn đã custom
        For Each nc As KHUNG_BTCT_3D.SlabCell In _slabCells.Cells
            Dim prev As KHUNG_BTCT_3D.SlabCell = Nothing
            If prevCellMapML.TryGetValue(nc.Id, prev) AndAlso prev.BelowStoryId = nc.BelowStoryId Then
                ' Thickness, offset and IsActive are restored here, as in the grid-lines
                ' branch.
                nc.Thickness = prev.Thickness : nc.SlabOffset = prev.SlabOffset
                nc.IsActive = prev.IsActive
            End If
        Next
        ' [MANUAL] Restore tiết diện dầm thường đã custom
        For Each nm As KHUNG_BTCT_3D.Member In _members.Members
            Dim prev As KHUNG_BTCT_3D.Member = Nothing
            ' Only section, offsets and IsActive are restored; axes and story come from
            ' regeneration.
            If prevMap.TryGetValue(nm.Id, prev) Then
                nm.B = prev.B
                nm.H = prev.H
                nm.OffsetB1 = prev.OffsetB1
                nm.OffsetB1y = prev.OffsetB1y
                nm.IsActive = prev.IsActive
            End If
        Next

        ' GIU CO DOC: them lai cot ABSOLUTE + dam chan mong da luu
        _members.Members.AddRange(savedAbsMembersML)
        ' TU DONG CHIA O SAN KHI DAM FREEHAND DI NGANG MIEN SAN
        SubdivideSlabsByFreehandBeams()
        For Each st In _grid.AxesZ
            AssignNamesForStory(st)
        Next

        ' ── TỰ ĐỘNG ĐẶT TÊN DM-x cho dầm tầng Mái ──────────────────────────
        ' CHỈ xét dầm tầng Mái đang hoạt động.
        ' Thanh cùng kích thước (B|H) dùng chung một tên DM-x:
        ' 1) Nhóm các dầm có tiết diện giống nhau
        ' 2) Sắp xếp tăng dần theo Id ổn định (dầm theo trục/tầng nhất quán)
        ' 3) Gán tên DM-1, DM-2, ... theo thứ tự nhóm
        Dim dsMap As New Dictionary(Of String, Integer)
        Dim dsIndex As Integer = 0
        ' This runs after AssignNamesForStory, so active roof beams end up with DM-x names.
        ' Inactive beams keep their earlier names.
        For Each b In _members.Members.
            Where(Function(m) m.IsActive AndAlso m.StoryId = "Mái" AndAlso m.Type = KHUNG_BTCT_3D.MemberType.Beam).
            OrderBy(Function(m) m.Id)
            ' Ordering by Id keeps numbering stable between runs. Sizes 300x500, 220x400 and
            ' 300x500 in Id order give DM-1, DM-2 and DM-1.
            Dim dsKey As String = String.Format("{0}|{1}", b.B, b.H)
            If Not dsMap.ContainsKey(dsKey) Then
                dsIndex += 1
                dsMap(dsKey) = dsIndex
            End If
            b.Name = "DM-" & dsMap(dsKey).ToString
        Next
        UpdateModelInfoLabel()
    End Sub

#End Region
End Class
