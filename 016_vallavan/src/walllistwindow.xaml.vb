' Lists the wall segments of a tank grid in a data grid, one row per segment on each X and Y axis,
' and lets the user design a wall, copy a design to walls of the same type, and draw walls. Each
' load first purges WallDesigns entries whose keys no longer match any current segment, then
' builds a WallRow for each segment through MakeRow. The grid's WallDesigns dictionary is the
' shared state: every handler reads and writes it with the key "Dir_AxisId_StartId_EndId" and then
' calls LoadWalls, so the rows always show the dictionary's current state. Selecting a row raises
' HighlightWallRequested with that row's panel ids.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Collections.Generic
Imports vallavan.BE_NUOC_3D

Public Class WallListWindow

    ' ================================================================
    ' PHẦN 4: ROW MODEL
    ' ================================================================

    Public Class WallRow
        Public Property Ten As String
        Public Property AxisId As String
        Public Property AxisDir As String           ' "X" | "Y"
        Public Property LoaiTuong As String
        ''' <summary>
        ''' The default is always replaced by MakeRow, which takes the material from an existing
        ''' design entry or falls back to the same text.
        ''' </summary>
        Public Property VatLieu As String = "Bê tông"
        Public Property SegStartId As String = ""
        Public Property SegEndId As String = ""
        Public Property L_mm As Double
        Public Property B_mm As Double
        Public Property TrangThai As String
        Public Property IsDesigned As Boolean
        Public Property PanelIds As New List(Of String)
        Public Property IsMirrored As Boolean = False  ' đồng bộ vào WallDesignData.IsMirrored

        ''' <summary>
        ''' The key must match the format built in MakeRow and PurgeStaleWallDesigns. An axis with
        ''' no segments has empty ids, so axis "A" in direction X gives "X_A__".
        ''' </summary>
        Public ReadOnly Property DictKey As String
            Get
                Return $"{AxisDir}_{AxisId}_{SegStartId}_{SegEndId}"
            End Get
        End Property
    End Class

    ' ================================================================
    ' PHẦN 5: FIELDS & CTOR
    ' ================================================================

    ' Grid reference
    Dim _grid As TankGridSystem

    ' Event để thông báo cho owner highlight tấm trên AutoCAD
    Public Event HighlightWallRequested(panelIds As List(Of String))

    Public Sub New(grid As TankGridSystem)
        InitializeComponent()
        ' _grid must be assigned before LoadWalls, because loading reads it and may already remove
        ' stale designs from it while the window is being built.
        _grid = grid
        LoadWalls()
    End Sub

    ' ================================================================
    ' PHẦN 6: LOAD WALLS
    ' ================================================================

    Private Sub LoadWalls()

        ' Bước 0: dọn LLists thiết kế bị stale trước khi nạp UI
        ' (panel bị xóa hoặc diện tích tường thu hẹp)
        Dim purged = PurgeStaleWallDesigns()

        Dim rows As New List(Of WallRow)
        Dim nX = _grid.AxesX.Count
        Dim nY = _grid.AxesY.Count

        ' ── DÃY X: duyệt segments từng đoạn ────────────────────────
        For i As Integer = 0 To nX - 1
            Dim axis = _grid.AxesX(i)
            ' The first and last axes are boundary walls and the rest are interior walls. With a
            ' single axis, index 0 is both first and last, so it counts as a boundary wall.
            Dim loai = If(i = 0 OrElse i = nX - 1, "Vách biên", "Vách giữa")
            ' Only the last axis is mirrored, and only when there are at least two axes. For
            ' example, nX = 3 mirrors index 2, while nX = 1 mirrors nothing.
            Dim isMirroredX = (i = nX - 1 AndAlso nX > 1)

            Dim segs = _grid.GetWallSegments("X", axis.Id)
            If segs.Count = 0 Then
                ' An axis without segments still gets one placeholder row with length 0 and empty
                ' ids, so any design stored under its key stays reachable.
                rows.Add(MakeRow(axis.Id, "X", loai, "", "", 0, axis.SectionB, New List(Of String)(), 0, isMirroredX))
            Else
                For Each seg In segs
                    ' The segment index is passed as a name suffix only when the axis is split
                    ' into more than one segment. A single segment gets index 0 and no suffix.
                    rows.Add(MakeRow(axis.Id, "X", loai, seg.StartId, seg.EndId,
                                     seg.Length, axis.SectionB, seg.PanelIds,
                                     If(seg.TotalSegCount > 1, seg.SegIndex, 0),
                                     isMirroredX))
                Next
            End If
        Next

        ' ── DÃY Y: duyệt segments từng đoạn ────────────────────────
        For j As Integer = 0 To nY - 1
            Dim axis = _grid.AxesY(j)
            Dim loai = If(j = 0 OrElse j = nY - 1, "Vách biên", "Vách giữa")
            Dim isMirroredY = (j = nY - 1 AndAlso nY > 1)

            Dim segs = _grid.GetWallSegments("Y", axis.Id)
            If segs.Count = 0 Then
                rows.Add(MakeRow(axis.Id, "Y", loai, "", "", 0, axis.SectionB, New List(Of String)(), 0, isMirroredY))
            Else
                For Each seg In segs
                    rows.Add(MakeRow(axis.Id, "Y", loai, seg.StartId, seg.EndId,
                                     seg.Length, axis.SectionB, seg.PanelIds,
                                     If(seg.TotalSegCount > 1, seg.SegIndex, 0),
                                     isMirroredY))
                Next
            End If
        Next

        ' A new list replaces ItemsSource on every load, so the previous selection is lost.
        ' btnDesign_Click restores it by key.
        dgWalls.ItemsSource = rows


        ' Update info label
        Dim designed = rows.Where(Function(r) r.IsDesigned).Count
        lblInfo.Text = $"({rows.Count} tường — {designed} đã thiết kế)" &
                       If(purged > 0, $"  —  đã dọn {purged} thiết kế cũ không còn hợp lệ", "")
    End Sub

    ' Helper tạo row từ segment data
    Private Function MakeRow(axisId As String, dir As String,
                              loai As String, segStartId As String, segEndId As String,
                              lengthMm As Double, bMm As Double,
                              panelIds As List(Of String), segIndex As Integer,
                              Optional isMirrored As Boolean = False) As WallRow
        ' For axis "2", segIndex 3 gives "Tường T2-3", and segIndex 0 gives "Tường T2".
        Dim ten = "Tường T" & axisId & If(segIndex > 0, "-" & segIndex, "")
        Dim key = $"{dir}_{axisId}_{segStartId}_{segEndId}"
        ' An entry that exists but is not flagged IsDesigned counts as not designed, so its row
        ' disables Apply and Draw.
        Dim designed = _grid.WallDesigns.ContainsKey(key) AndAlso _grid.WallDesigns(key).IsDesigned
        ' Cập nhật IsMirrored vào WallDesigns nếu đã có thiết kế
        If designed Then _grid.WallDesigns(key).IsMirrored = isMirrored
        ' Material is read from any existing entry, even one that is not yet designed.
        Dim vatLieu = If(_grid.WallDesigns.ContainsKey(key), _grid.WallDesigns(key).VatLieu, "Bê tông")
        Return New WallRow With {
            .Ten = ten, .AxisId = axisId, .AxisDir = dir,
            .LoaiTuong = loai, .VatLieu = vatLieu,
            .SegStartId = segStartId, .SegEndId = segEndId,
            .L_mm = lengthMm, .B_mm = bMm,
            .PanelIds = panelIds,
            .IsMirrored = isMirrored,
            .TrangThai = If(designed, "✓ Đã thiết kế", "— Chưa thiết kế"),
            .IsDesigned = designed
        }
    End Function

    ' ================================================================
    ' DỌN LLists THIẾT KẾ BỊ STALE
    ' Một LLists "stale" là mục trong WallDesigns có khóa không còn
    ' ứng với segment nào của lưới hiện tại.
    ' Hàm trả về số mục bị xóa (0 = không có gì stale).
    ' ================================================================
    Private Function PurgeStaleWallDesigns() As Integer
        ' Collects every key the current grid can produce, in the same format as WallRow.DictKey.
        Dim validSegKeys As New HashSet(Of String)()

        For Each axis In _grid.AxesX
            Dim segs = _grid.GetWallSegments("X", axis.Id)
            If segs.Count = 0 Then
                ' The placeholder key for an axis without segments is kept valid, so a design made
                ' on that placeholder row is not purged.
                validSegKeys.Add($"X_{axis.Id}__")
            Else
                For Each seg In segs
                    validSegKeys.Add($"X_{axis.Id}_{seg.StartId}_{seg.EndId}")
                Next
            End If
        Next
        For Each axis In _grid.AxesY
            Dim segs = _grid.GetWallSegments("Y", axis.Id)
            If segs.Count = 0 Then
                validSegKeys.Add($"Y_{axis.Id}__")
            Else
                For Each seg In segs
                    validSegKeys.Add($"Y_{axis.Id}_{seg.StartId}_{seg.EndId}")
                Next
            End If
        Next

        ' The keys are copied into a list before removal, because removing from a Dictionary while
        ' enumerating its Keys throws InvalidOperationException.
        Dim staleKeys = _grid.WallDesigns.Keys _
                            .Where(Function(k) Not validSegKeys.Contains(k)) _
                            .ToList()
        For Each k In staleKeys
            _grid.WallDesigns.Remove(k)
        Next

        ' This count is shown in the info label. Zero hides the purge note.
        Return staleKeys.Count
    End Function

    ' ================================================================
    ' PHẦN 7: EVENT HANDLERS
    ' ================================================================

    Private Sub dgWalls_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' TryCast yields Nothing when the selection is cleared, for example after ItemsSource is
        ' replaced.
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        Dim hasSelection = (row IsNot Nothing)
        btnDesign.IsEnabled = hasSelection
        ' Apply and Draw both index WallDesigns directly, so they are enabled only for rows whose
        ' design exists and is flagged designed.
        btnApply.IsEnabled = hasSelection AndAlso row.IsDesigned
        btnDrawSelected.IsEnabled = hasSelection AndAlso row.IsDesigned
        If hasSelection Then RaiseEvent HighlightWallRequested(row.PanelIds)
    End Sub

    Private Sub btnDesign_Click(sender As Object, e As RoutedEventArgs)
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        If row Is Nothing Then Return

        ' Lấy WallDesignData từ WallDesigns, hoặc tạo mới
        Dim data = GetOrCreateDesign(row)

        ' For a wall with no design yet, data is a new object that is not in the dictionary, so
        ' cancelling the dialog stores nothing.
        Dim dlg As New WallDesignWindow(data, _grid)
        dlg.Owner = Me
        If dlg.ShowDialog() = True Then
            ' Lưu kết quả
            data.IsDesigned = True
            ' The design is marked designed and stored only after the dialog returns True.
            ' ShowDialog returns a nullable Boolean, so False and Nothing both skip this step.
            _grid.WallDesigns(data.DictKey) = data
            ' LoadWalls creates new row objects, so the old row is found again in the new list by
            ' matching DictKey.
            LoadWalls()
            ' Restore selection
            For Each r As WallRow In TryCast(dgWalls.ItemsSource, List(Of WallRow))
                If r.DictKey = row.DictKey Then
                    dgWalls.SelectedItem = r
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub btnApply_Click(sender As Object, e As RoutedEventArgs)
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        If row Is Nothing OrElse Not row.IsDesigned Then Return
        ' A row with IsDesigned set came from an entry that existed at the last load, so this
        ' direct lookup finds it.
        Dim src = _grid.WallDesigns(row.DictKey)

        ' Áp thiết kế cho tất cả tường cùng loại
        ' Chỉ áp dụng cho segment có cùng loại tương, không phải hướng
        Dim rows = TryCast(dgWalls.ItemsSource, List(Of WallRow))
        Dim count = 0

        For Each r As WallRow In rows
            ' Bỏ qua segment đang được chọn
            If r.DictKey = row.DictKey Then Continue For


            ' Chỉ áp dụng cho segment có cùng loại tường
            If r.LoaiTuong = row.LoaiTuong Then
                ' Áp dụng cho tất cả segment có cùng loại
                ' (kể cả segment đã được thiết kế riêng)
                Dim clone = src.Clone()
                ' Each clone takes the target row's identity and dimensions, so it is stored under
                ' that row's own key.
                clone.AxisId = r.AxisId
                clone.AxisDir = r.AxisDir
                clone.SegStartId = r.SegStartId
                clone.SegEndId = r.SegEndId
                clone.Ten_V = r.Ten
                clone.L_V = r.L_mm
                clone.B_THANH_V = r.B_mm
                clone.IsDesigned = True

                ' Giữ nguyên một phần thiết kế cũ nếu có (không ghi đè toàn bộ)
                If _grid.WallDesigns.ContainsKey(r.DictKey) Then
                    Dim existing = _grid.WallDesigns(r.DictKey)
                    ' Giữ nguyên một số thông số màn hình đã nhập
                    clone.VatLieu = existing.VatLieu
                    clone.WallOpenings = existing.WallOpenings
                End If

                _grid.WallDesigns(r.DictKey) = clone
                ' Every row of the same type except the source is counted, whether it was designed
                ' before or not.
                count += 1
            End If
        Next

        MessageBox.Show($"Đã áp dụng cho {count} tường loại '{row.LoaiTuong}'.",
                        "Áp dụng thiết kế", MessageBoxButton.OK, MessageBoxImage.Information)
        ' Reloading refreshes the status column and counts after the copied designs are stored.
        LoadWalls()
    End Sub

    Private Sub btnDrawSelected_Click(sender As Object, e As RoutedEventArgs)
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        If row Is Nothing OrElse Not row.IsDesigned Then Return
        Dim data = _grid.WallDesigns(row.DictKey)

        ' The window is hidden while the draw module runs and shown again afterwards. The rows are
        ' then rebuilt from WallDesigns.
        Me.Hide()
        WallDrawModule_Be3D.VeVachBe_3D(data, _grid.NorlazoVeThep, _grid.TyLeBanVe)
        Me.Show()
        LoadWalls()
    End Sub

    Private Sub btnDrawAll_Click(sender As Object, e As RoutedEventArgs)
        ' Takes every flagged entry in WallDesigns, including designs for walls that are not
        ' currently selected.
        Dim designed = _grid.WallDesigns.Values.Where(Function(d) d.IsDesigned).ToList()
        If designed.Count = 0 Then
            MessageBox.Show("Chưa có tường nào được thiết kế.", "Thông báo",
                            MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        ' The same hide, draw, show and reload order is used as when drawing a single wall.
        Me.Hide()
        WallDrawModule_Be3D.VeVachBe_3D_All(designed, _grid)
        Me.Show()
        LoadWalls()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ' ================================================================
    ' PHẦN 8: HELPER
    ' ================================================================

    Private Function GetOrCreateDesign(row As WallRow) As WallDesignData
        Dim key = row.DictKey
        ' An existing entry is returned as the same object held in the dictionary, with its mirror
        ' flag refreshed from the row.
        If _grid.WallDesigns.ContainsKey(key) Then
            ' Cập nhật IsMirrored vào design hiện có
            Dim existing = _grid.WallDesigns(key)
            existing.IsMirrored = row.IsMirrored
            Return existing
        End If

        ' A new design is built from the row but not added to WallDesigns. btnDesign_Click stores
        ' it only when the dialog is confirmed.
        Dim d As New WallDesignData()
        d.AxisId = row.AxisId
        d.AxisDir = row.AxisDir
        d.SegStartId = row.SegStartId
        d.SegEndId = row.SegEndId
        d.IsMirrored = row.IsMirrored

        d.LOAI_VACH = row.LoaiTuong
        d.Ten_V = row.Ten
        d.L_V = row.L_mm
        d.B_THANH_V = row.B_mm
        ' Height and lid and base thicknesses start from the grid's tank values, and the remaining
        ' fields get fixed starting values.
        d.CDD_V = _grid.TankHeight          ' CDD từ grid
        d.H_NAP_V = _grid.DefaultLidThickness
        d.H_DAY_V = _grid.DefaultBaseThickness
        d.CDN_V = 0
        d.SL_V = 1
        Return d
    End Function

End Class
