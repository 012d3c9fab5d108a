Imports vallavan.BE_NUOC_3D

Public Class WallListWindow

    Private _grid As TankGridSystem
    Public Class WallRow
        Public Property Ten As String               ' "Tường T1-2"
        Public Property AxisId As String            ' "0" ~ "19"
        Public Property AxisDir As String           ' "X" hoặc "Y"
        Public Property LoaiTuong As String         ' "Vách biên" / "Vách giữa"
        Public Property VatLieu As String = "Bê tông"
        ''' <summary>ID trục đầu đoạn (ví dụ "1")</summary>
        Public Property SegStartId As String = ""
        ''' <summary>ID trục cuối đoạn (ví dụ "2")</summary>
        Public Property SegEndId As String = ""
        Public Property L_mm As Double
        Public Property B_mm As Double
        Public Property TrangThai As String         ' "— Chưa thiết kế" / "✓ Đã thiết kế"
        Public Property IsDesigned As Boolean
        ''' <summary>PanelId đang highlight (để cyan khi chọn)</summary>
        Public Property PanelIds As New List(Of String)

        ''' <summary>
        ''' Must match the keys built in MakeRow and PurgeStaleWallDesigns, or designs will not be
        ''' found and will be purged as stale. An axis with no segments gives empty end IDs, e.g.
        ''' "X_3__".
        ''' </summary>
        Public ReadOnly Property DictKey As String
            Get
                Return $"{AxisDir}_{AxisId}_{SegStartId}_{SegEndId}"
            End Get
        End Property

        ''' <summary>
        ''' True only for the last axis in its direction, and only when that direction has more than
        ''' one axis.
        ''' </summary>
        Public Property IsMirrored As Boolean = False
    End Class
    Public Event HighlightWallRequested(panelIds As List(Of String))

    Public Sub New(grid As TankGridSystem)
        InitializeComponent()
        _grid = grid
        ' The grid must already hold its axes, because LoadWalls reads them here.
        LoadWalls()
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    '  LOAD & HIỂN THỊ
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub LoadWalls()
        ' ── Bước 1: Dọn thiết kế cũ & đoạn không còn hợp lệ ──────────────
        Dim purged = Me.PurgeStaleWallDesigns()

        Dim rows As New List(Of WallRow)
        Dim nX = _grid.AxesX.Count
        Dim nY = _grid.AxesY.Count

        ' ── Bước 2: THÊM HÀNG MỚI CHO TỪNG ĐOẠN ──────────────────
        ' Vách phân theo X (dọc, B song song trục X)
        For i = 0 To nX - 1
            Dim ax As WallAxis = _grid.AxesX(i)
            ' The first and last axes are boundary walls. With a single axis, that axis is both.
            Dim isOuter As Boolean = (i = 0 Or i = nX - 1)
            Dim loai As String = If(isOuter, "Vách biên", "Vách giữa")
            ' Passed on as the mirror flag. With one axis it is never mirrored.
            Dim isLastX As Boolean = (i = nX - 1 AndAlso nX > 1)

            Dim segs = _grid.GetWallSegments("X", ax.Id)
            ' An axis with no segments still gets one row, with zero length and empty end IDs, so
            ' it can be designed.
            If segs.Count = 0 Then
                rows.Add(MakeRow(ax.Id, "X", loai, "", "", 0, ax.SectionB, New List(Of String), 0, isLastX))
            Else
                For Each seg In segs
                    ' The index suffix is used only when the axis is split. For example, segment 2
                    ' of 3 on axis 4 becomes "Tường T4-2", and a single segment stays "Tường T4".
                    rows.Add(MakeRow(ax.Id, "X", loai, seg.StartId, seg.EndId, seg.Length, ax.SectionB, seg.PanelIds,
                                     If(seg.TotalSegCount > 1, seg.SegIndex, 0), isLastX))
                Next
            End If
        Next

        ' Vách phân theo Y (ngang, B song song trục Y)
        For j = 0 To nY - 1
            Dim ay As WallAxis = _grid.AxesY(j)
            Dim isOuter As Boolean = (j = 0 Or j = nY - 1)
            Dim loai As String = If(isOuter, "Vách biên", "Vách giữa")
            Dim isLastY As Boolean = (j = nY - 1 AndAlso nY > 1)

            Dim segs = _grid.GetWallSegments("Y", ay.Id)
            If segs.Count = 0 Then
                rows.Add(MakeRow(ay.Id, "Y", loai, "", "", 0, ay.SectionB, New List(Of String), 0, isLastY))
            Else
                For Each seg In segs
                    rows.Add(MakeRow(ay.Id, "Y", loai, seg.StartId, seg.EndId, seg.Length, ay.SectionB, seg.PanelIds,
                                     If(seg.TotalSegCount > 1, seg.SegIndex, 0), isLastY))
                Next
            End If
        Next

        ' Each load makes new WallRow objects, so callers that keep a selection must find it again
        ' by DictKey.
        dgWalls.ItemsSource = rows
        Dim designed = rows.Where(Function(r) r.IsDesigned).Count
        lblInfo.Text = $"({rows.Count} tường — {designed} đã thiết kế)" &
               If(purged > 0, $"  —  đã dọn {purged} thiết kế cũ không còn hợp lệ", "")
    End Sub

    Private Function MakeRow(axisId As String, dir As String,
                         loai As String, segStartId As String,
                         segEndId As String, lengthMm As Double,
                         bMm As Double, panelIds As List(Of String),
                         segIndex As Integer, Optional isMirrored As Boolean = False) As WallRow
        ' With segIndex 0 the name has no suffix.
        Dim ten = $"Tường T{axisId}" & If(segIndex > 0, $"-{segIndex}", "")
        Dim dk = $"{dir}_{axisId}_{segStartId}_{segEndId}"
        ' A stored design that is not marked IsDesigned shows as not designed, but it still
        ' supplies the material.
        Dim designed = _grid.WallDesigns.ContainsKey(dk) AndAlso _grid.WallDesigns(dk).IsDesigned
        Dim vatLieu = If(_grid.WallDesigns.ContainsKey(dk), _grid.WallDesigns(dk).VatLieu, "Bê tông")
        ' This writes the current mirror flag back into the stored design, so each load updates it
        ' from the axis position.
        If designed Then
            _grid.WallDesigns(dk).IsMirrored = isMirrored
        End If

        Return New WallRow With {
        .Ten = ten,
        .AxisId = axisId,
        .AxisDir = dir,
        .LoaiTuong = loai,
        .VatLieu = vatLieu,
        .SegStartId = segStartId,
        .SegEndId = segEndId,
        .L_mm = lengthMm,
        .B_mm = bMm,
        .PanelIds = panelIds,
        .IsMirrored = isMirrored,
        .TrangThai = If(designed, "✓ Đã thiết kế", "— Chưa thiết kế"),
        .IsDesigned = designed
    }
    End Function

    ''' <summary>
    ''' Xoá tất cả WallDesigns trỏ vào trục không còn hợp lệ.
    ''' Trả về số mục đã dọn.
    ''' </summary>
    Private Function PurgeStaleWallDesigns() As Integer
        ' Tập hợp: tất cả dictKey hợp lệ dựa trên axis + segments
        Dim validKeys As New HashSet(Of String)
        For Each ax In _grid.AxesX
            Dim segs = _grid.GetWallSegments("X", ax.Id)
            If segs.Count = 0 Then
                validKeys.Add($"X_{ax.Id}__")
            Else
                For Each seg In segs
                    validKeys.Add($"X_{ax.Id}_{seg.StartId}_{seg.EndId}")
                Next
            End If
        Next
        For Each ay In _grid.AxesY
            Dim segs = _grid.GetWallSegments("Y", ay.Id)
            If segs.Count = 0 Then
                validKeys.Add($"Y_{ay.Id}__")
            Else
                For Each seg In segs
                    validKeys.Add($"Y_{ay.Id}_{seg.StartId}_{seg.EndId}")
                Next
            End If
        Next

        ' The keys are copied with ToList first, because removing entries while enumerating the
        ' dictionary would throw.
        Dim staleKeys = _grid.WallDesigns.Keys.
        Where(Function(k) Not validKeys.Contains(k)).ToList()
        For Each k In staleKeys
            _grid.WallDesigns.Remove(k)
        Next
        Return staleKeys.Count
    End Function

    ' ══════════════════════════════════════════════════════════════════════════
    '  CHỌN DÒNG → CYAN HIGHLIGHT TRONG CAD
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub dgWalls_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        Dim hasSel = row IsNot Nothing
        btnDesign.IsEnabled = hasSel
        ' Apply and draw read WallDesigns(row.DictKey) directly, so they are enabled only for
        ' designed rows whose key exists.
        btnApply.IsEnabled = hasSel AndAlso row.IsDesigned
        btnDrawSelected.IsEnabled = hasSel AndAlso row.IsDesigned

        ' Cyan highlight: truyền PanelIds ra ngoài để command xử lý CAD
        If hasSel Then
            ' This is raised only when a row is selected. Clearing the selection sends nothing.
            RaiseEvent HighlightWallRequested(row.PanelIds)
        End If
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    '  BƯỚC 1 — THIẾT KẾ
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub btnDesign_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        If row Is Nothing Then Return

        ' A new design is not stored here. It enters WallDesigns only if the dialog returns True,
        ' so Cancel leaves the dictionary unchanged.
        Dim design = GetOrCreateDesign(row)

        Dim dlg As New WallDesignWindow(design, _grid)
        dlg.Owner = Me
        If dlg.ShowDialog = True Then
            design.IsDesigned = True
            _grid.WallDesigns(design.DictKey) = design

            LoadWalls() ' hiện lại bảng, chọn dòng vừa xong
            ' The old row object is gone after the reload, so the same wall is found again by its
            ' key.
            For Each r In DirectCast(dgWalls.ItemsSource, List(Of WallRow))
                If r.DictKey = row.DictKey Then
                    dgWalls.SelectedItem = r
                    Exit For
                End If
            Next
        End If
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    '  BƯỚC 1b — ÁP DỤNG THIẾT KẾ CHO TẤT CẢ TƯỜNG CÙNG LOẠI
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub btnApply_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        ' Guarding on IsDesigned keeps the direct dictionary lookup below from failing on a
        ' missing key.
        If row Is Nothing OrElse Not row.IsDesigned Then Return

        Dim srcDesign = _grid.WallDesigns(row.DictKey)
        Dim allRows = TryCast(dgWalls.ItemsSource, List(Of WallRow))
        Dim copyCount = 0

        For Each o In allRows
            ' The source wall itself is skipped, so the count excludes it.
            If o.DictKey = row.DictKey Then Continue For
            ' The copy goes to every other row of the same wall type, designed or not, and
            ' overwrites any design already there.
            If o.LoaiTuong = row.LoaiTuong Then
                ' Clone cấu hình thuộc tính (VL, thép, mác bê tông, v.v) 
                Dim copy = srcDesign.Clone()
                ' Giữ lại thông tin định danh & hình học của đoạn hiện tại
                copy.AxisId = o.AxisId
                copy.AxisDir = o.AxisDir
                copy.SegStartId = o.SegStartId
                copy.SegEndId = o.SegEndId
                copy.Ten_V = o.Ten
                copy.L_V = o.L_mm
                copy.B_THANH_V = o.B_mm
                copy.IsDesigned = True

                ' Kế thừa LỖ CỬA và VẬT LIỆU tuỳ biến từ lưới
                If _grid.WallDesigns.ContainsKey(o.DictKey) Then
                    Dim oldD = _grid.WallDesigns(o.DictKey)
                    copy.VatLieu = oldD.VatLieu
                    copy.WallOpenings = oldD.WallOpenings
                End If

                _grid.WallDesigns(o.DictKey) = copy
                copyCount += 1
            End If
        Next

        System.Windows.MessageBox.Show($"Đã áp dụng cho {copyCount} tường loại '{row.LoaiTuong}'.",
                    "Áp dụng thiết kế", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
        ' The reload refreshes the status column for the walls that were just copied.
        LoadWalls()
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    '  BƯỚC 2 — VẼ TƯỜNG ĐÃ CHỌN
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub btnDrawSelected_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim row = TryCast(dgWalls.SelectedItem, WallRow)
        If row Is Nothing OrElse Not row.IsDesigned Then Return

        Dim design = _grid.WallDesigns(row.DictKey)

        ' Ẩn cửa sổ trước khi vẽ để không bị che (vẽ lên CAD)
        Me.Hide()

        ' Gọi vẽ (dùng design từ _grid.WallDesigns ĐÃ CÓ lỗ cửa)
        WallDrawModule_Be3D.VeVachBe_3D(design, _grid.NorlazoVeThep, _grid.TyLeBanVe)

        ' Hiện lại sau khi vẽ xong
        Me.Show()


        LoadWalls()
    End Sub

    Private Sub btnDrawAll_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Lấy tất cả design đã hoàn thành
        Dim allDesigns = _grid.WallDesigns.Values.Where(Function(d) d.IsDesigned).ToList()
        ' With no designed walls, the window stays open and nothing is drawn.
        If allDesigns.Count = 0 Then
            System.Windows.MessageBox.Show("Chưa có tường nào được thiết kế.", "Thông báo",
                            System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            Return
        End If

        ' The window is hidden while drawing and shown again afterwards.
        Me.Hide()

        ' Gọi hàm vẽ toàn bộ (dùng _grid.WallDesigns)
        WallDrawModule_Be3D.VeVachBe_3D_All(allDesigns, _grid)

        Me.Show()


        ' The list is reloaded after drawing so it reflects the current state of WallDesigns.
        LoadWalls()
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    '  ĐÓNG
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub btnClose_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub


    ' ══════════════════════════════════════════════════════════════════════════
    '  HELPERS
    ' ══════════════════════════════════════════════════════════════════════════

    ''' <summary>Lấy design từ dict, hoặc tạo mới với giá trị mặc định.</summary>
    Private Function GetOrCreateDesign(row As WallRow) As WallDesignData
        Dim dk = row.DictKey
        If _grid.WallDesigns.ContainsKey(dk) Then
            Dim d = _grid.WallDesigns(dk)
            ' The mirror flag follows the row's current axis position even when the dialog is
            ' later cancelled.
            d.IsMirrored = row.IsMirrored ' cập nhật trạng thái gương
            Return d
        Else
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
            ' Giá trị mặc định từ grid
            d.CDD_V = _grid.TankHeight
            d.H_NAP_V = _grid.DefaultLidThickness
            d.H_DAY_V = _grid.DefaultBaseThickness
            d.CDN_V = 0
            d.SL_V = 1
            Return d
        End If
    End Function

End Class
