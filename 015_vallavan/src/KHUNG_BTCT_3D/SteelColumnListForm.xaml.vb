' Shows the stories of one column, records per-story steel data for each story through a detail
' dialog, keeps a queue of columns, and draws one or all queued columns into the active AutoCAD
' document. All steel data lives in _steelAllCols, a dictionary handed in by the owner window and
' changed in place. Queue items point at the same per-column story dictionaries, so status text
' can be recomputed from either side. Initialize must run before the window loads. The owner then
' calls LoadColumn or LoadAllColumns, and the grid buttons edit, copy, queue or draw. Closing only
' hides the window, so the queue and edits survive until it is shown again.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports vallavan.Ve_Cot

Namespace KHUNG_BTCT_3D
Partial Public Class SteelColumnListForm
    Inherits Window

    ' ── Tham chiếu chính ─────────────────────────────────────────────────────
    Private _currentColKey As String
    ''' <summary>
    ''' Quantity of the column on screen. Initialize and txtQuantity_LostFocus keep it at 1 or more.
    ''' </summary>
    Private _currentQuantity As Integer = 1
    Private _grid As GridSystem
    Private _members As MemberCollection
    ''' <summary>
    ''' Shared with the owner: column key → (story id → steel data). Every change in this window is
    ''' written into these same inner dictionaries, so nothing has to be copied back.
    ''' </summary>
    Private _steelAllCols As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))
    ''' <summary>
    ''' Cast to KHUNG_BTCT_3D_WPF for highlighting and saving. It is also hidden and re-shown around
    ''' drawing.
    ''' </summary>
    Private _ownerWindow As Window
    ''' <summary>
    ''' One list instance reused by RefreshStoryRows. Its rows are also walked in order when a
    ''' design is copied to the floors above.
    ''' </summary>
    Private _currentRows As New List(Of StoryRowVM)

    ' ── Collection queue ─────────────────────────────────────────────────────
    Private _queue As New List(Of ColumnQueueItem)
    ''' <summary>
    ''' Raised around programmatic changes of dgQueue's selection or source, so
    ''' dgQueue_SelectionChanged returns at once instead of reloading the column and highlighting it
    ''' on the canvas.
    ''' </summary>
    Private _suppressQueueSelection As Boolean = False

    ' ── Khởi tạo ─────────────────────────────────────────────────────────────
    Public Sub Initialize(colKey As String, quantity As Integer,
                          grid As GridSystem, members As MemberCollection,
                          steelAllCols As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)),
                          ownerWindow As Window)
        ' Window_Loaded reads these fields, so this must be called before the window is shown.
        _currentColKey = colKey
        ' A quantity of 0 or less becomes 1. For example, 0 → 1 and 4 → 4.
        _currentQuantity = If(quantity < 1, 1, quantity)
        _grid = grid
        _members = members
        _steelAllCols = steelAllCols
        _ownerWindow = ownerWindow
        ' Guarantees an entry for the key, because later code such as btnBoTriTang_Click indexes
        ' _steelAllCols directly.
        If Not _steelAllCols.ContainsKey(colKey) Then
            _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)
        End If
    End Sub

    ''' <summary>
    ''' Uses the key and quantity stored by Initialize.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Load cột đang chọn trên canvas chính
        LoadCurrentColumn(_currentColKey, _currentQuantity)
    End Sub

    ' ── Gọi từ KHUNG_BTCT_3D_WPF khi user chọn cột trên canvas ──────────────
    Public Sub LoadColumn(colKey As String, quantity As Integer)
        ' Adds an empty story dictionary for a column seen for the first time.
        If Not _steelAllCols.ContainsKey(colKey) Then
            _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)
        End If
        ' Nếu cột đang có trong queue thì highlight dòng đó
        Dim qIdx = _queue.FindIndex(Function(q) q.ColKey = colKey)
        ' The selection moves with the suppress flag raised, so the handler does not highlight the
        ' column back on the canvas the user just clicked. LoadCurrentColumn below loads the
        ' column whether or not it is queued.
        If qIdx >= 0 Then
            _suppressQueueSelection = True
            dgQueue.SelectedIndex = qIdx
            _suppressQueueSelection = False
        End If
        LoadCurrentColumn(colKey, quantity)
        ' Brings this window forward after the owner's canvas had focus.
        Activate()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole queue from the owner's column list. It keeps any name or quantity the
    ''' user already edited for a key that is still present.
    ''' </summary>
    Public Sub LoadAllColumns(allColKeys As List(Of KeyValuePair(Of String, String)),
                               Optional preSelectColKey As String = "")
        ' allColKeys: List of (colKey, displayName)
        ' Bảo toàn displayName và quantity đã chỉnh trong session hiện tại
        Dim existingNames As New Dictionary(Of String, String)
        ' Snapshot taken before Clear. For example, if C1 was renamed to "C1-A" with quantity 3, a
        ' reload with (C1,"C1"),(C2,"C2") yields C1 = "C1-A"/3 and C2 = "C2"/1.
        Dim existingQtys As New Dictionary(Of String, Integer)
        For Each qi In _queue
            existingNames(qi.ColKey) = qi.DisplayName
            existingQtys(qi.ColKey) = qi.Quantity
        Next
        ' The new queue holds only the keys passed in. Their steel data stays in _steelAllCols
        ' even when a key leaves the queue.
        _queue.Clear()
        For Each kv In allColKeys
            Dim colKey = kv.Key
            If Not _steelAllCols.ContainsKey(colKey) Then
                _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)
            End If
            ' The same dictionary object is stored as SteelByStory, so later per-story edits show
            ' up in the queue status without relinking.
            Dim storyDict = _steelAllCols(colKey)
            ' Ưu tiên displayName/quantity từ session cũ, fallback từ canvas chính
            Dim savedName As String = Nothing
            existingNames.TryGetValue(colKey, savedName)
            Dim savedQty As Integer
            ' TryGetValue leaves savedQty at 0 on a miss, so the If picks 1 instead.
            Dim qty As Integer = If(existingQtys.TryGetValue(colKey, savedQty), savedQty, 1)
            _queue.Add(New ColumnQueueItem With {
                .ColKey = colKey,
                .DisplayName = If(Not String.IsNullOrEmpty(savedName), savedName, kv.Value),
                .Quantity = qty,
                .TrangThai = If(storyDict.Values.Any(Function(sd) sd.HasDesign), "✓ Đã bố trí", "Chưa bố trí"),
                .SteelByStory = storyDict
            })
        Next
        ' Rebinds the grid before the selection is set. Otherwise SelectedIndex would refer to the
        ' old item list.
        RefreshQueue()
        ' Chọn cột đã pre-select nếu có, ngược lại chọn dòng đầu tiên
        Dim selIdx As Integer = 0
        If Not String.IsNullOrEmpty(preSelectColKey) Then
            Dim preIdx = _queue.FindIndex(Function(q) q.ColKey = preSelectColKey)
            If preIdx >= 0 Then selIdx = preIdx
        End If
        ' selIdx stays 0 when the pre-selected key is empty or not in the queue. An empty queue
        ' leaves the current column untouched.
        If _queue.Count > 0 Then
            _suppressQueueSelection = True
            dgQueue.SelectedIndex = selIdx
            _suppressQueueSelection = False
            Dim selItem = _queue(selIdx)
            ' Loads directly because the suppressed selection change did not load anything.
            LoadCurrentColumn(selItem.ColKey, selItem.Quantity)
        End If
        Activate()
    End Sub

    ' ── Load cột hiện tại ────────────────────────────────────────────────────
    Private Sub LoadCurrentColumn(colKey As String, quantity As Integer)
        ' The quantity is stored as given. It is clamped only in Initialize and the text-box
        ' handlers.
        _currentColKey = colKey
        _currentQuantity = quantity
        ' Ưu tiên DisplayName đã chỉnh sửa trong queue
        Dim queueItem = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
        ' A name edited in the queue wins. A column that is not queued shows its raw key.
        Dim displayName As String = If(queueItem IsNot Nothing, queueItem.DisplayName, colKey)
        txtColKey.Text = displayName
        txtQuantity.Text = quantity.ToString()
        Me.Title = "Bố trí thép cột — " & displayName
        ' Ensures the key exists before RefreshStoryRows indexes _steelAllCols with it.
        If Not _steelAllCols.ContainsKey(colKey) Then
            _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)
        End If
        ' Story rows come first. The source-column state then reflects the dictionary that those
        ' rows read.
        RefreshStoryRows(colKey)
        RefreshSourceState(colKey)
    End Sub

    Private Sub RefreshSourceState(colKey As String)
        Dim queueItem = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
        ' A column counts as designed when any one of its stories has HasDesign. A single story is
        ' enough to enable copying.
        Dim colHasDesign As Boolean = _steelAllCols.ContainsKey(colKey) AndAlso _steelAllCols(colKey).Values.Any(Function(sd) sd.HasDesign)
        btnApplyDesign.IsEnabled = colHasDesign
        txtSourceColName.Text = If(colHasDesign, If(queueItem IsNot Nothing, queueItem.DisplayName, colKey), "(chưa bố trí)")
        ' Orange marks a column whose design can be copied. Grey marks one with nothing to copy.
        txtSourceColName.Foreground = New SolidColorBrush(If(colHasDesign, Color.FromRgb(240, 165, 0), Color.FromRgb(138, 155, 176)))
    End Sub

    Private Sub RefreshStoryRows(colKey As String)
        _currentRows.Clear()
        ' Dùng SteelColumnBridge để lấy danh sách tầng
        Dim storyCols = SteelColumnBridge.GetStoryColsByKey(_members, _grid, colKey)
        If storyCols.Count = 0 Then
            dgStories.ItemsSource = Nothing
            Return
        End If
        Dim storyDict = _steelAllCols(colKey)
        For k = 0 To storyCols.Count - 1
            Dim sc = storyCols(k)
            ' Lấy tên tầng từ GridAxis
            Dim gridAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = sc.StoryId)
            ' Lấy steel data nếu đã bố trí
            Dim sd As SteelColumnStoryData = Nothing
            ' A story with no saved data gets sd = Nothing and is shown as not designed.
            storyDict.TryGetValue(sc.StoryId, sd)
            _currentRows.Add(New StoryRowVM With {
                .ColKey = colKey,
                .Stt = k + 1,
                .StoryId = sc.StoryId,
                .TenTang = If(gridAxis IsNot Nothing, gridAxis.Name, sc.StoryId),
                .TietDien = $"{CInt(sc.B)}×{CInt(sc.H)} mm",
                .TrangThai = If(sd IsNot Nothing AndAlso sd.HasDesign, "✓ Đã bố trí", "Chưa bố trí"),
                .ColB = sc.B,
                .ColH = sc.H
            })
        Next
        ' Clearing first forces the grid to rebind. Assigning the same list instance again would
        ' not refresh its rows.
        dgStories.ItemsSource = Nothing
        dgStories.ItemsSource = _currentRows
    End Sub

    ' ── Refresh queue DataGrid ────────────────────────────────────────────────
    Private Sub RefreshQueue()
        ' Rebinding can raise SelectionChanged, so the flag keeps that from reloading a column.
        _suppressQueueSelection = True
        dgQueue.ItemsSource = Nothing
        dgQueue.ItemsSource = _queue
        _suppressQueueSelection = False
    End Sub

    Private Sub RefreshQueueStatus()
        For Each qi In _queue
            ' Status is recomputed from each item's own dictionary, which is normally the shared
            ' entry in _steelAllCols.
            qi.TrangThai = If(qi.SteelByStory.Values.Any(Function(sd) sd.HasDesign), "✓ Đã bố trí", "Chưa bố trí")
        Next
        ' Re-reads the existing items so the changed status text is displayed.
        dgQueue.Items.Refresh()
    End Sub

    ' ── Chọn cột trong queue → load tầng + tên nguồn + highlight + bật Thiết kế ───
    Private Sub dgQueue_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Skips selection changes made by code, because those callers load the column themselves.
        If _suppressQueueSelection Then Return
        Dim item = TryCast(dgQueue.SelectedItem, ColumnQueueItem)
        If item Is Nothing Then Return
        txtColKey.Text = item.DisplayName
        txtQuantity.Text = item.Quantity.ToString()
        _currentColKey = item.ColKey
        _currentQuantity = item.Quantity
        Me.Title = "Bố trí thép cột — " & item.DisplayName
        ' Adopts the item's dictionary for a key that is missing, so the indexer in
        ' RefreshStoryRows finds it.
        If Not _steelAllCols.ContainsKey(item.ColKey) Then
            _steelAllCols(item.ColKey) = item.SteelByStory
        End If
        RefreshStoryRows(item.ColKey)
        ' Chỉ bật button "Thiết kế" và hiển thị tên cột nguồn khi cột đã có thép
        Dim colHasDesign As Boolean = item.SteelByStory IsNot Nothing AndAlso item.SteelByStory.Values.Any(Function(sd) sd.HasDesign)
        btnApplyDesign.IsEnabled = colHasDesign
        txtSourceColName.Text = If(colHasDesign, item.DisplayName, "(chưa bố trí)")
        txtSourceColName.Foreground = New SolidColorBrush(If(colHasDesign, Color.FromRgb(240, 165, 0), Color.FromRgb(138, 155, 176)))
        ' ── Highlight cột đang chọn trong queue trên canvas chính ───────────
        Dim wpfWin = TryCast(_ownerWindow, KHUNG_BTCT_3D_WPF)
        ' Only an owner of type KHUNG_BTCT_3D_WPF can highlight. Any other owner is ignored.
        If wpfWin IsNot Nothing Then wpfWin.HighlightColumn(item.ColKey)
    End Sub

    Private Sub btnApplyDesign_Click(sender As Object, e As RoutedEventArgs)
        ' The current column is the copy source. Every other queued column is a possible target.
        If String.IsNullOrEmpty(_currentColKey) Then Return
        Dim sourceDict = If(_steelAllCols.ContainsKey(_currentColKey),
                            _steelAllCols(_currentColKey), Nothing)
        ' Guard repeats the button state.
        If sourceDict Is Nothing OrElse Not sourceDict.Values.Any(Function(sd) sd.HasDesign) Then Return
        ' Tên cột nguồn: ưu tiên lấy từ Queue (tên thực tế), không lấy từ txtColKey
        Dim sourceItem = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
        Dim sourceDisplayName As String = If(sourceItem IsNot Nothing, sourceItem.DisplayName, _currentColKey)
        ' Danh sách cột đích: tất cả trừ cột nguồn
        Dim targets = _queue.Where(Function(q) q.ColKey <> _currentColKey).ToList()
        If targets.Count = 0 Then
            MessageBox.Show("Không có cột nào khác để áp dụng.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        ' Hiển thị dialog chọn
        Dim chosen = ShowApplyDialog(sourceDisplayName, targets)
        ' Nothing or an empty list means the dialog was cancelled or closed, so nothing is
        ' changed.
        If chosen Is Nothing OrElse chosen.Count = 0 Then Return ' Huỷ
        ' Apply cho từng cột được chọn
        For Each ck In chosen
            ' Targets without data get a new dictionary. Targets with data keep any story that the
            ' source does not have.
            If Not _steelAllCols.ContainsKey(ck) Then _steelAllCols(ck) = New Dictionary(Of String, SteelColumnStoryData)
            Dim targetDict = _steelAllCols(ck)
            For Each kvp In sourceDict
                Dim cp As New SteelColumnStoryData()
                ' Each target gets a new object filled by CopyFrom, not a reference to the
                ' source's entry, so later edits to one column do not go through the other's story
                ' objects.
                cp.CopyFrom(kvp.Value)
                ' Overwrites by story id. For example, a source with T1,T2 and a target with T2,T3
                ' leaves the target with the copied T1,T2 and its own T3.
                targetDict(kvp.Key) = cp
            Next
            Dim qi = _queue.FirstOrDefault(Function(q) q.ColKey = ck)
            ' Relinks the queue item to the dictionary just written, so RefreshQueueStatus reads
            ' the updated data.
            If qi IsNot Nothing Then qi.SteelByStory = targetDict
        Next
        RefreshQueueStatus()
        ' The owner saves at once. The null-conditional skips saving when the owner is another
        ' window type.
        TryCast(_ownerWindow, KHUNG_BTCT_3D_WPF)?.SaveProjectNow()
        MessageBox.Show("Đã áp dụng thiết kế " & sourceDisplayName & " cho " & chosen.Count & " cột.",
                        "Hoàn tất", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    ' ── Dialog chọn cột đích ─────────────────────────────────────────────────
    Private Function ShowApplyDialog(sourceName As String, targets As List(Of ColumnQueueItem)) As List(Of String)
        ' Trả về danh sách colKey được chọn, hoặc Nothing nếu huỷ
        Dim dlg As New Window()
        dlg.Title = "Áp dụng thiết kế cột"
        dlg.Width = 380
        dlg.SizeToContent = SizeToContent.Height
        dlg.WindowStartupLocation = WindowStartupLocation.CenterOwner
        dlg.Owner = Me
        ' This background and the colors below are fixed RGB values, not theme resources.
        dlg.Background = New SolidColorBrush(Color.FromRgb(46, 52, 64))
        dlg.ResizeMode = ResizeMode.NoResize

        Dim root As New StackPanel With {.Margin = New Thickness(14)}

        ' Label
        Dim lbl As New TextBlock With {
            .Text = "Áp dụng thiết kế  " & sourceName & "  cho:",
            .Foreground = New SolidColorBrush(Color.FromRgb(181, 207, 255)),
            .FontSize = 13, .FontWeight = FontWeights.Bold,
            .Margin = New Thickness(0, 0, 0, 8)
        }
        root.Children.Add(lbl)

        ' ListBox với checkbox
        Dim scroller As New ScrollViewer With {
            .MaxHeight = 320, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto,
            .Margin = New Thickness(0, 0, 0, 10)
        }
        Dim listPanel As New StackPanel()
        scroller.Content = listPanel

        ' ── "Chọn tất cả" ───────────────────────────────────────────────────
        Dim cbAll As New CheckBox With {
            .Content = "Chọn tất cả",
            .Foreground = New SolidColorBrush(Color.FromRgb(192, 200, 216)),
            .FontWeight = FontWeights.Bold,
            .Margin = New Thickness(0, 0, 0, 6),
            .IsChecked = False
        }
        listPanel.Children.Add(cbAll)

        ' Đường phân cách
        Dim sep As New Border With {
            .Height = 1,
            .Background = New SolidColorBrush(Color.FromRgb(74, 85, 104)),
            .Margin = New Thickness(0, 0, 0, 6)
        }
        listPanel.Children.Add(sep)

        ' Kept apart from listPanel's children so the handlers touch only target boxes, not cbAll
        ' or the separator.
        Dim chkList As New List(Of CheckBox)()
        For Each ti In targets
            ' A ✓ after the name warns that this target already has its own design, which will be
            ' overwritten story by story.
            Dim hasD = ti.SteelByStory IsNot Nothing AndAlso ti.SteelByStory.Values.Any(Function(sd) sd.HasDesign)
            Dim cb As New CheckBox With {
                .Content = ti.DisplayName & If(hasD, "  ✓", ""),
                .Tag = ti.ColKey,
                .Foreground = New SolidColorBrush(Color.FromRgb(192, 200, 216)),
                .Margin = New Thickness(4, 2, 0, 2),
                .IsChecked = False
            }
            listPanel.Children.Add(cb)
            chkList.Add(cb)
        Next
        ' ── Logic tích/bỏ tích tất cả ─────────────────────────────────────
        AddHandler cbAll.Checked, Sub(s2, ev2)
                                      For Each cb In chkList
                                          cb.IsChecked = True
                                      Next
                                  End Sub
        AddHandler cbAll.Unchecked, Sub(s2, ev2)
                                        For Each cb In chkList
                                            cb.IsChecked = False
                                        Next
                                    End Sub
        root.Children.Add(scroller)

        ' Nút bấm
        Dim btnPanel As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
        Dim btnApply As New Button With {.Content = "Áp dụng", .Background = New SolidColorBrush(Color.FromRgb(30, 107, 58)),
            .Foreground = Brushes.White, .BorderThickness = New Thickness(0), .Padding = New Thickness(14, 6, 14, 6),
            .Margin = New Thickness(0, 0, 6, 0), .Cursor = Cursors.Hand}
        Dim btnCancel2 As New Button With {.Content = "Hủy",
            .Background = New SolidColorBrush(Color.FromRgb(58, 74, 90)),
            .Foreground = New SolidColorBrush(Color.FromRgb(192, 200, 216)),
            .BorderThickness = New Thickness(0), .Padding = New Thickness(14, 6, 14, 6), .Cursor = Cursors.Hand}
        btnPanel.Children.Add(btnApply)
        btnPanel.Children.Add(btnCancel2)
        root.Children.Add(btnPanel)
        dlg.Content = root

        ' Captured by the Apply handler. It stays Nothing for Cancel or the window's close button.
        Dim result As List(Of String) = Nothing
        AddHandler btnApply.Click, Sub(s2, ev2)
                                       ' Collects the keys stored in Tag of each ticked box, in
                                       ' the order the targets were listed.
                                       Dim checked2 = chkList.Where(Function(c) c.IsChecked.Value).Select(Function(c) CStr(c.Tag)).ToList()
                                       ' Applying with no box ticked shows a warning and leaves
                                       ' the dialog open.
                                       If checked2.Count = 0 Then
                                           MessageBox.Show("Vui lòng chọn ít nhất một cột.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                           Return
                                       End If
                                       result = checked2
                                       dlg.Close()
                                   End Sub
        AddHandler btnCancel2.Click, Sub(s2, ev2) dlg.Close()
        ' Blocks until the dialog closes, so result has its final value when it is returned.
        dlg.ShowDialog()
        Return result
    End Function

    ' ── Bố trí tầng ──────────────────────────────────────────────────────────
    Private Sub btnBoTriTang_Click(sender As Object, e As RoutedEventArgs)
        ' The row button carries its StoryRowVM in Tag, which tells which column and story to
        ' edit.
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        Dim vm = TryCast(btn.Tag, StoryRowVM)
        If vm Is Nothing Then Return
        ' Lấy hoặc tạo SteelColumnStoryData cho tầng này
        Dim storyDict = _steelAllCols(vm.ColKey)
        Dim sd As SteelColumnStoryData = Nothing
        storyDict.TryGetValue(vm.StoryId, sd)
        ' A story with no data gets a fresh object, which is not stored unless the dialog is
        ' confirmed.
        If sd Is Nothing Then sd = New SteelColumnStoryData()
        ' Mở SteelColumnDetailForm child window
        Dim detailForm As New SteelColumnDetailForm()
        detailForm.Initialize(vm.ColKey, vm.StoryId, vm.TenTang, vm.ColB, vm.ColH, sd)
        detailForm.Owner = Me
        If detailForm.ShowDialog() = True Then
            ' Only OK (ShowDialog = True) stores the result. Cancelling leaves the dictionary as
            ' it was.
            storyDict(vm.StoryId) = detailForm.ResultData
            ' Nếu người dùng yêu cầu copy lên tầng trên
            If detailForm.ApplyToUpperFloors Then
                ' Walks the rows in the order the bridge returned them and fills every row after
                ' the edited one. For example, with rows T1..T4 and T2 edited, T3 and T4 receive
                ' the data.
                Dim found = False
                For Each cr In _currentRows
                    If found Then
                        ' Each later story is given detailForm.ResultData itself, not a CopyFrom
                        ' copy like the one used in btnApplyDesign_Click.
                        storyDict(cr.StoryId) = detailForm.ResultData
                        cr.TrangThai = "✓ Đã bố trí"
                    End If
                    If cr.StoryId = vm.StoryId Then found = True
                Next
            End If
            vm.TrangThai = "✓ Đã bố trí"
            ' Row status is updated on the existing view models, so a refresh is enough and no
            ' rebind is needed.
            dgStories.Items.Refresh()
            RefreshQueueStatus()
            ' The first designed story enables copying from this column.
            RefreshSourceState(vm.ColKey)
        End If
    End Sub

    ' ── Helpers: lấy/format thông tin cột ────────────────────────────────────
    Private Function GetCurrentColKey() As String
        Return _currentColKey
    End Function
    Private Function GetCurrentQuantity() As Integer
        ' TryParse writes 0 on failure, so "abc" → 0 → 1, "-3" → 1 and "5" → 5.
        Dim q As Integer = 1 : Integer.TryParse(txtQuantity.Text.Trim(), q) : Return If(q < 1, 1, q)
    End Function

    ' ── Lưu displayName / quantity vào queue khi người dùng sửa ──────────
    Private Sub txtColKey_LostFocus(sender As Object, e As RoutedEventArgs)
        ' Only the queued item is renamed. For a column that is not queued, the typed name is used
        ' only when it is added to the queue.
        Dim newName = txtColKey.Text.Trim()
        If String.IsNullOrEmpty(newName) OrElse String.IsNullOrEmpty(_currentColKey) Then Return
        Dim item = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
        ' An unchanged name skips the title update and the grid refresh.
        If item IsNot Nothing AndAlso item.DisplayName <> newName Then
            item.DisplayName = newName
            Me.Title = "Bố trí thép cột — " & newName
            dgQueue.Items.Refresh()
        End If
    End Sub
    Private Sub txtQuantity_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim q As Integer = 1
        Integer.TryParse(txtQuantity.Text.Trim(), q)
        ' Both statements belong to the single-line If, so an invalid or non-positive entry is
        ' replaced by "1" on screen as well.
        If q < 1 Then q = 1 : txtQuantity.Text = "1"
        _currentQuantity = q
        ' Only a queued column stores its quantity on an item. Otherwise it lives in
        ' _currentQuantity and the text box.
        Dim item = _queue.FirstOrDefault(Function(qi) qi.ColKey = _currentColKey)
        If item IsNot Nothing Then
            item.Quantity = q
            dgQueue.Items.Refresh()
        End If
    End Sub

    ' ── Vẽ ngay ──────────────────────────────────────────────────────────────
    Private Sub btnVeNgay_Click(sender As Object, e As RoutedEventArgs)
        Dim m_Actives As New Active_main
        ' When Kiem_Tra_Ban_Quyen99 returns False, Active_main is shown as a modal dialog through
        ' the AutoCAD application and nothing is drawn.
        If Not m_Actives.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(m_Actives)
        Else
            Dim colKey = GetCurrentColKey()
            ' Returns silently if no column is loaded.
            If String.IsNullOrEmpty(colKey) OrElse Not _steelAllCols.ContainsKey(colKey) Then Return
            Dim storyDict = _steelAllCols(colKey)
            ' Kiểm tra có ít nhất 1 tầng được bố trí
            If Not storyDict.Values.Any(Function(sd) sd.HasDesign) Then
                MessageBox.Show("Vui lòng bố trí thép ít nhất 1 tầng trước khi vẽ.",
                                "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If

            ' Ưu tiên DisplayName đã chỉnh sửa trong queue khi truyền xuống overlay
            Dim queueItem = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
            Dim displayName As String = If(queueItem IsNot Nothing, queueItem.DisplayName, colKey)

            ' Wraps the single column in the same collections that btnVeTatCa_Click builds, so
            ' both go through DrawColumns. The quantity is re-read from the text box.
            Dim colKeys As New List(Of String) From {colKey}
            Dim quantities As New Dictionary(Of String, Integer) From {{colKey, GetCurrentQuantity()}}
            Dim sbd As New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)) From {{colKey, storyDict}}
            Dim nameDict As New Dictionary(Of String, String) From {{colKey, displayName}}
            DrawColumns(colKeys, sbd, quantities, nameDict)
        End If
    End Sub

    ' ── Thêm vào danh sách ────────────────────────────────────────────────────
    Private Sub btnThemVaoDanhSach_Click(sender As Object, e As RoutedEventArgs)
        ' The typed name becomes the queue name. An empty box falls back to the key.
        Dim displayName = txtColKey.Text.Trim()
        Dim qty = GetCurrentQuantity()
        If String.IsNullOrEmpty(_currentColKey) Then Return
        ' Kiểm tra đã có thép chưa trước khi thêm
        If Not _steelAllCols.ContainsKey(_currentColKey) Then Return
        Dim storyDict = _steelAllCols(_currentColKey)
        ' Only designed columns can be queued, which is why the new item's status is set to
        ' designed directly.
        If Not storyDict.Values.Any(Function(sd) sd.HasDesign) Then
            MessageBox.Show("Vui lòng bố trí thép ít nhất 1 tầng trước khi thêm vào danh sách.",
                            "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        ' One queue entry per key. A duplicate is refused with a message.
        If _queue.Any(Function(q) q.ColKey = _currentColKey) Then
            MessageBox.Show("Cột này đã có trong danh sách.", "Thông báo",
                            MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        ' SteelByStory is the shared dictionary, so later story edits reach this item.
        _queue.Add(New ColumnQueueItem With {
            .ColKey = _currentColKey,
            .DisplayName = If(String.IsNullOrEmpty(displayName), _currentColKey, displayName),
            .Quantity = qty,
            .TrangThai = "✓ Đã bố trí",
            .SteelByStory = storyDict
        })
        RefreshQueue()
    End Sub

    ' ── Xóa khỏi queue ───────────────────────────────────────────────────────
    Private Sub btnXoaQueue_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        Dim item = TryCast(btn.Tag, ColumnQueueItem)
        If item Is Nothing Then Return
        ' Only the queue entry is removed. The column's data stays in _steelAllCols and in the
        ' owner's project.
        _queue.Remove(item)
        RefreshQueue()
    End Sub

    ' ── Vẽ tất cả ────────────────────────────────────────────────────────────
    Private Sub btnVeTatCa_Click(sender As Object, e As RoutedEventArgs)
        Dim m_Actives As New Active_main
        If Not m_Actives.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(m_Actives)
        Else
            ' Chỉ lấy cột có thép
            Dim items = _queue.Where(Function(q) q.SteelByStory.Values.Any(Function(sd) sd.HasDesign)).ToList()
            If items.Count = 0 Then
                MessageBox.Show("Không có cột nào đã bố trí thép trong danh sách.",
                                "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If
            Dim keys = items.Select(Function(q) q.ColKey).ToList()
            ' Three dictionaries keyed by column key carry quantity, name and story data to
            ' DrawColumns in parallel.
            Dim qty = items.ToDictionary(Function(q) q.ColKey, Function(q) q.Quantity)
            Dim names = items.ToDictionary(Function(q) q.ColKey, Function(q) q.DisplayName)
            Dim sbd As New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))
            For Each q In items
                sbd(q.ColKey) = q.SteelByStory
            Next
            DrawColumns(keys, sbd, qty, names)
        End If
    End Sub

    ' ── Entry point vẽ thực sự với AutoCAD ───────────────────────────────────
    Private Sub DrawColumns(colKeys As List(Of String),
                            steelDict As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)),
                            quantities As Dictionary(Of String, Integer),
                            Optional displayNames As Dictionary(Of String, String) = Nothing)
        ' A failed parse writes 0, so both non-numeric and non-positive scales fall back to 25.
        Dim scale As Double = 25.0
        Double.TryParse(txtScale.Text.Trim(), scale)
        If scale <= 0 Then scale = 25.0
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Without an active document the method returns before any window is hidden.
        If doc Is Nothing Then Return
        If _ownerWindow IsNot Nothing Then _ownerWindow.Hide()
        ' Both windows are hidden for the duration of drawing. The Finally block shows them again
        ' even after an error.
        Me.Hide()
        Try
            ' 1. Ghi tham số bố trí vào Registry
            WriteDrawParamsToRegistry(steelDict)
            ' 2. Sync vào Data_Column_List
            SteelColumnBridge.PopulateForDraw(_grid, _members, colKeys, steelDict, quantities)

            ' 3. Gán DisplayName vào label cho từng cột (Queue → Data_Column_List)
            If displayNames IsNot Nothing Then
                ' Pairs the k-th key with entry k of Data_Column_List, which is indexed from 1. An
                ' empty or missing name leaves that entry's label alone.
                For k As Integer = 1 To colKeys.Count
                    Dim col_key = colKeys(k - 1)
                    Dim dispName As String = Nothing
                    If displayNames.TryGetValue(col_key, dispName) AndAlso Not String.IsNullOrEmpty(dispName) Then
                        molSYS_VAR.Data_Column_List(k).A_Label = dispName
                    End If
                Next
            End If

            ' 4. Set độ lớn chữ theo tỉ lệ
            Dim chieuCaoChu As Double = scale * 2.5
            mdl6.SYS_D_TextH_SMc = CDec(chieuCaoChu)
            mdl6.SYS_D_TextH_BIGc = CDec(chieuCaoChu)
            mdl6.SYS_D_TextH_MIDc = CDec(chieuCaoChu)
            ' ──────────────────────────────────────────────────────────────────────────
            ' Gán SYS_Ti_Le_Mat_Dung trước khi vẽ
            mdl6.SYS_Ti_Le_Mat_Dung = CDec(scale)
            mdl_setup_vallavan.sxc_TyLe1 = scale
            ' Lấy thép bổ sung từ tầng đầu tiên có bố trí thép
            Dim firstSteel = steelDict.Values.SelectMany(Function(sd) sd.Values).FirstOrDefault(Function(ss) ss.HasDesign)

            If firstSteel IsNot Nothing Then
                molSYS_VAR.SYS_DESIGN_Stirrup_A_Sub = firstSteel.Stirrup.SubA
            End If

            ' Set lại DimStyle
            mdl6.SYS_DIM_STYLE = mdl_setup_vallavan.SYS_DIMSTYLE_SXC & CInt(scale).ToString
            mdl6.SYS_DIMSTYLE_SUBcc = mdl6.SYS_DIM_STYLE & "." & CInt(scale).ToString

            ' ──────────────────────────────────────────────────────────────────────────
            ' Lock tài liệu trong quá trình vẽ
            Using doc.LockDocument()
                ' Load lại các Style và chữ
                mdl_setup_vallavan.Khoi_Tao_vallavan()
                ' Styles are rebuilt inside the lock because they modify the document, which must
                ' be locked when edited from a modeless window.
                mdl_setup_vallavan.Khoi_Tao_Dim_Style(CInt(scale))
                ' bắt buộc phải có.
                mdl2.Create_Dim_Style_Subc(CInt(scale))
                ' The False argument and the prepared globals above go into the actual drawing
                ' call, which uses the data that PopulateForDraw synced.
                Draw_Column_Type3s.Draw_Column_Type3_Ex(scale, False)
                ' Set lại ColorIdx bằng BYLAYER
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CECOLOR", "BYLAYER")
            End Using
        Catch ex As Exception
            ' Any drawing error is reported, not rethrown, and control then passes to Finally.
            MessageBox.Show("Lỗi vẽ: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Restores this window first, then the owner.
            Me.Show()
            If _ownerWindow IsNot Nothing Then _ownerWindow.Show()
        End Try

    End Sub

    ' ── Helpers: ghi Registry phục vụ DrawColumns ────────────────

    Private Sub WriteDrawParamsToRegistry(steelDict As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)))
        ' Every drawing option below is passed to Regs.Set under this path as a string.
        Dim cot_Thep_VallaVan = "ByDemands\NT\TKC"
        ' ── Vị trí nối thép ──
        Regs.Set(cot_Thep_VallaVan, "radVTNT_Chan_Cot", rdoNoiChan.IsChecked.ToString(), Nothing)
        Regs.Set(cot_Thep_VallaVan, "cbNoiThepSole", chkSole.IsChecked.ToString(), Nothing)
        ' ── Vị trí cột ──
        Regs.Set(cot_Thep_VallaVan, "rCotBien", rdoCotBien.IsChecked.ToString(), Nothing)
        ' ── Khoảng nối thép ──
        Dim dNoi As Integer = 30
        ' TryParse writes 0 on failure, so a non-numeric entry is set back to 30.
        If Not Integer.TryParse(txtDNoi.Text.Trim(), dNoi) Then dNoi = 30
        ' Blank or non-numeric input is stored as 30.
        Regs.Set(cot_Thep_VallaVan, "txtKhoangNoiThep", dNoi.ToString(), Nothing)

        ' ── Đoạn vượt nối ──
        Dim L2MoiNoi As Integer = 0
        ' On failure, TryParse writes 0, so an invalid entry is stored as "0".
        Integer.TryParse(txtL2MoiNoi.Text.Trim(), L2MoiNoi)
        Regs.Set(cot_Thep_VallaVan, "L2MoiNoi", L2MoiNoi.ToString(), Nothing)

        ' ── Đai + phụ: lấy từ tầng đầu tiên có data ──
        Dim firstSteel = steelDict.Values.SelectMany(Function(sd) sd.Values).FirstOrDefault(Function(ss) ss.HasDesign)
        ' The stirrup values come from the first designed story that the enumeration finds. With
        ' none, the defaults 100/200/400 are used.
        Regs.Set(cot_Thep_VallaVan, "aDauCot", If(firstSteel?.Stirrup.A1, 100).ToString(), Nothing)
        ' aChanCot: a3 = đai chân cột (nếu 0 thì fallback a1)
        Dim aChan As Integer = If(firstSteel?.Stirrup.A3, 0)
        ' A zero A3 falls back to A1. For example, A1 = 100 and A3 = 0 store 100, and A3 = 150
        ' stores 150.
        If aChan = 0 Then aChan = If(firstSteel?.Stirrup.A1, 100)
        Regs.Set(cot_Thep_VallaVan, "aChanCot", aChan.ToString(), Nothing)
        Regs.Set(cot_Thep_VallaVan, "aGiuaCot", If(firstSteel?.Stirrup.A2, 200).ToString(), Nothing)
        Regs.Set(cot_Thep_VallaVan, "aBoSung", If(firstSteel?.Stirrup.SubA, 400).ToString(), Nothing)

    End Sub

    ''' <summary>
    ''' Hides, like OnClosing does, so the queue and edits stay in memory.
    ''' </summary>
    Private Sub btnDong_Click(sender As Object, e As RoutedEventArgs)
        ' Ẩn thay vì đóng, giữ lại thông tin đã bố trí
        Me.Hide()
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        ' Every close request is cancelled, so this window instance is never closed from here and
        ' only hidden.
        e.Cancel = True
        Me.Hide()
    End Sub

End Class

End Namespace
