' Lets the user assign column reinforcement story by story, keep a queue of columns, copy one
' column's design onto others, and send one or all queued columns to an AutoCAD drawing routine.
' All steel data lives in the nested dictionary passed to Initialize, keyed by column key and then
' story id. Queue items and story rows hold references into it, so edits made through the detail
' form show up in the queue status without copying. Initialize must run before the window loads,
' because Window_Loaded reads the stored key and dictionary. LoadColumn and LoadAllColumns go
' through LoadCurrentColumn, which rebuilds the story grid and the apply-design panel, and closing
' only hides the window, so the queue survives between showings.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports vallavan.Ve_Cot

Namespace KHUNG_BTCT_3D

Partial Public Class SteelColumnListForm
    Inherits Window

    ' ── State ──────────────────────────────────────────────────────────
    Private _currentColKey As String
    ''' <summary>
    ''' Fallback quantity; Initialize and txtQuantity_LostFocus clamp it to at least 1, but
    ''' LoadCurrentColumn stores whatever it is given.
    ''' </summary>
    Private _currentQuantity As Integer = 1
    ''' <summary>
    ''' Grid and member model handed to SteelColumnBridge to find a column's story segments and to
    ''' prepare drawing; the Z axes supply story names.
    ''' </summary>
    Private _grid As GridSystem
    Private _members As MemberCollection
    ''' <summary>
    ''' Caller-owned store: the outer key is the column key and the inner key the story id. Entries
    ''' are created empty on demand, and the reference is kept rather than copied, so every change
    ''' made here is visible to the caller.
    ''' </summary>
    Private _steelAllCols As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))
    ''' <summary>
    ''' Hidden while drawing; when it is a KHUNG_BTCT_3D_WPF it is also used to highlight the
    ''' selected column and to save the project.
    ''' </summary>
    Private _ownerWindow As Window
    ''' <summary>
    ''' Story rows for the current column, in the order GetStoryColsByKey returns; that order
    ''' decides which rows count as following rows in btnBoTriTang_Click.
    ''' </summary>
    Private _currentRows As New List(Of StoryRowVM)
    ''' <summary>
    ''' Columns waiting to be drawn; each item's SteelByStory normally points at the same inner
    ''' dictionary held in _steelAllCols.
    ''' </summary>
    Private _queue As New List(Of ColumnQueueItem)
    ''' <summary>
    ''' Set while the code itself changes dgQueue's selection or ItemsSource, so
    ''' dgQueue_SelectionChanged ignores those changes and reacts only to the user.
    ''' </summary>
    Private _suppressQueueSelection As Boolean = False

    ' ── Constructor ────────────────────────────────────────────────────
    Public Sub New()
        InitializeComponent()
    End Sub

    ' ── Initialize ────────────────────────────────────────────────────
    Public Sub Initialize(colKey As String, quantity As Integer,
                          grid As GridSystem, members As MemberCollection,
                          steelAllCols As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)),
                          ownerWindow As Window)
        ' Only stores references; nothing is displayed until Window_Loaded or a Load call. A
        ' quantity below 1, such as 0 or -2, becomes 1.
        _currentColKey = colKey
        _currentQuantity = If(quantity < 1, 1, quantity)
        _grid = grid
        _members = members
        _steelAllCols = steelAllCols
        _ownerWindow = ownerWindow

        ' Guarantees an inner dictionary for the key so that direct lookups by
        ' _steelAllCols(colKey) in RefreshStoryRows and btnBoTriTang_Click do not throw.
        If Not _steelAllCols.ContainsKey(colKey) Then
            _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)()
        End If
    End Sub

    ''' <summary>
    ''' Shows the column given to Initialize once the window is on screen.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        LoadCurrentColumn(_currentColKey, _currentQuantity)
    End Sub

    ' ── LoadColumn ───────────────────────────────────────────────────
    Public Sub LoadColumn(colKey As String, quantity As Integer)
        ' Switches an already open window to another column: it creates the column's storage if
        ' needed, selects its queue row if queued, reloads the detail panel and brings the window
        ' to the front.
        If Not _steelAllCols.ContainsKey(colKey) Then
            _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)()
        End If
        Dim qIdx = _queue.FindIndex(Function(q) q.ColKey = colKey)
        If qIdx >= 0 Then
            ' Without the flag, dgQueue_SelectionChanged would load the column a second time using
            ' the queue item's quantity instead of the quantity passed in.
            _suppressQueueSelection = True
            dgQueue.SelectedIndex = qIdx
            _suppressQueueSelection = False
        End If
        LoadCurrentColumn(colKey, quantity)
        Me.Activate()
    End Sub

    ' ── Load toàn bộ cột vào queue ───────────────────────────────────
    ' preSelectColKey: ColKey cần chọn sẵn
    Public Sub LoadAllColumns(allColKeys As List(Of KeyValuePair(Of String, String)),
                           Optional preSelectColKey As String = "")
        ' Lưu DisplayName và Quantity đã chỉnh trong phiên hiện tại
        Dim savedNames As New Dictionary(Of String, String)
        Dim savedQtys As New Dictionary(Of String, Integer)
        For Each q In _queue
            savedNames(q.ColKey) = q.DisplayName
            savedQtys(q.ColKey) = q.Quantity
        Next

        ' The queue is rebuilt from allColKeys, whose Key is the column key and Value the default
        ' display name; any queued column missing from that list is dropped.
        _queue.Clear()

        For Each kvp In allColKeys
            Dim colKey = kvp.Key
            If Not _steelAllCols.ContainsKey(colKey) Then
                _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)()
            End If
            Dim steelCol = _steelAllCols(colKey)

            ' Ưu tiên DisplayName và Quantity từ phiên hiện tại
            Dim displayName As String = Nothing
            ' A saved name wins unless it is empty, otherwise kvp.Value is used, and a column not
            ' queued before starts at quantity 1. Example: the queue had C1 as "C1-A" with
            ' quantity 3, and the new list has C1 and C2; the result is C1 "C1-A" × 3 and C2 with
            ' its list name × 1.
            savedNames.TryGetValue(colKey, displayName)
            Dim qty As Integer
            Dim qtyVal = If(savedQtys.TryGetValue(colKey, qty), qty, 1)

            ' SteelByStory is the same dictionary instance as _steelAllCols(colKey), so later
            ' edits through the story grid change what this item's status is computed from.
            _queue.Add(New ColumnQueueItem With {
                .ColKey = colKey,
                .DisplayName = If(Not String.IsNullOrEmpty(displayName), displayName, kvp.Value),
                .Quantity = qtyVal,
                .TrangThai = If(steelCol.Values.Any(Function(sd) sd.HasDesign), "✓ Đã bố trí", "Chưa bố trí"),
                .SteelByStory = steelCol
            })
        Next

        ' The grid is rebound before selecting, so dgQueue already holds the new items when
        ' SelectedIndex is set.
        RefreshQueue()

        ' Chọn cột được lưu hoặc cột đầu tiên
        Dim selectIdx As Integer = 0
        ' An empty or unknown preSelectColKey leaves the first queued column selected.
        If Not String.IsNullOrEmpty(preSelectColKey) Then
            Dim idx = _queue.FindIndex(Function(q) q.ColKey = preSelectColKey)
            If idx >= 0 Then selectIdx = idx
        End If
        If _queue.Count > 0 Then
            ' Selection is suppressed and the column is loaded explicitly below, so it loads once.
            ' On an empty queue nothing is selected and the detail panel keeps its previous
            ' content.
            _suppressQueueSelection = True
            dgQueue.SelectedIndex = selectIdx
            _suppressQueueSelection = False
            ' Load cột đang chọn vào phần chi tiết
            Dim first = _queue(selectIdx)
            LoadCurrentColumn(first.ColKey, first.Quantity)
        End If
        Me.Activate()
    End Sub

    ' ── LoadCurrentColumn ────────────────────────────────────────────
    Private Sub LoadCurrentColumn(colKey As String, quantity As Integer)
        ' Central refresh for the detail area: it records the key and quantity, shows the queue's
        ' display name (or the raw key when the column is not queued) in the text box and title,
        ' then rebuilds the story rows and the source panel.
        _currentColKey = colKey
        _currentQuantity = quantity

        ' Hiển thị DisplayName từ queue thay vì ColKey
        Dim qItem = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
        Dim displayName = If(qItem IsNot Nothing, qItem.DisplayName, colKey)
        txtColKey.Text = displayName
        txtQuantity.Text = quantity.ToString()
        Me.Title = "Bố trí thép cột — " & displayName

        ' Storage is created first because RefreshStoryRows indexes _steelAllCols(colKey)
        ' directly.
        If Not _steelAllCols.ContainsKey(colKey) Then
            _steelAllCols(colKey) = New Dictionary(Of String, SteelColumnStoryData)()
        End If

        RefreshStoryRows(colKey)
        RefreshSourceState(colKey)
    End Sub

    ' ── RefreshSourceState ───────────────────────────────────────────
    Private Sub RefreshSourceState(colKey As String)
        ' The current column can serve as a copy source only when at least one story HasDesign.
        ' That enables btnApplyDesign and shows the name in orange; otherwise a grey placeholder
        ' is shown.
        Dim qItem = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
        Dim hasDes = _steelAllCols.ContainsKey(colKey) AndAlso
                     _steelAllCols(colKey).Values.Any(Function(sd) sd.HasDesign)
        btnApplyDesign.IsEnabled = hasDes
        txtSourceColName.Text = If(hasDes, If(qItem IsNot Nothing, qItem.DisplayName, colKey), "(chưa bố trí)")
        txtSourceColName.Foreground = New SolidColorBrush(
            If(hasDes, System.Windows.Media.Color.FromRgb(&HF0, &HA5, &H0), System.Windows.Media.Color.FromRgb(&H8A, &H9B, &HB0)))
    End Sub

    ' ── RefreshStoryRows ─────────────────────────────────────────────
    Private Sub RefreshStoryRows(colKey As String)
        ' Rebuilds one row per story segment of the column, discarding the previous row objects.
        _currentRows.Clear()

        Dim storyMembers = SteelColumnBridge.GetStoryColsByKey(_members, _grid, colKey)
        ' A column with no story members clears the grid and leaves _currentRows empty, so
        ' story-level actions have nothing to apply to.
        If storyMembers.Count = 0 Then
            dgStories.ItemsSource = Nothing
            Return
        End If

        Dim steelCol = _steelAllCols(colKey)

        For i = 0 To storyMembers.Count - 1
            Dim cTmp = storyMembers(i)
            ' The story label comes from the Z axis with the same id, falling back to the id
            ' itself when no axis matches.
            Dim gridAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = cTmp.StoryId)
            Dim tenTang = If(gridAxis IsNot Nothing, gridAxis.Name, cTmp.StoryId)
            Dim steelData As SteelColumnStoryData = Nothing
            steelCol.TryGetValue(cTmp.StoryId, steelData)

            ' Stt is 1-based. TietDien rounds B and H with CInt, so B = 300 and H = 450.4 give
            ' "300×450 mm", while ColB and ColH keep the unrounded values for the detail form.
            _currentRows.Add(New StoryRowVM With {
                .ColKey = colKey,
                .Stt = i + 1,
                .StoryId = cTmp.StoryId,
                .TenTang = tenTang,
                .TietDien = $"{CInt(cTmp.B)}×{CInt(cTmp.H)} mm",
                .TrangThai = If(steelData IsNot Nothing AndAlso steelData.HasDesign,
                                "✓ Đã bố trí", "Chưa bố trí"),
                .ColB = cTmp.B,
                .ColH = cTmp.H
            })
        Next

        ' Setting ItemsSource to Nothing first forces the DataGrid to re-read the list, because a
        ' List(Of T) raises no change notifications and assigning the same instance again would
        ' not refresh it.
        dgStories.ItemsSource = Nothing
        dgStories.ItemsSource = _currentRows
    End Sub

    ' ── RefreshQueue ─────────────────────────────────────────────────
    Private Sub RefreshQueue()
        ' Uses the same rebind as RefreshStoryRows. The flag is set because replacing ItemsSource
        ' can clear or change the selection and raise SelectionChanged.
        _suppressQueueSelection = True
        dgQueue.ItemsSource = Nothing
        dgQueue.ItemsSource = _queue
        _suppressQueueSelection = False
    End Sub

    ' ── RefreshQueueStatus ───────────────────────────────────────────
    Private Sub RefreshQueueStatus()
        ' Recomputes every queue item's status from its own SteelByStory; Items.Refresh then
        ' re-reads the rows so the changed status text is displayed.
        For Each q In _queue
            q.TrangThai = If(q.SteelByStory.Values.Any(Function(sd) sd.HasDesign),
                             "✓ Đã bố trí", "Chưa bố trí")
        Next
        dgQueue.Items.Refresh()
    End Sub

    ' ── dgQueue_SelectionChanged ──────────────────────────────────────
    Private Sub dgQueue_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Runs only for user selections. It repeats the work of LoadCurrentColumn with the item's
        ' own name and quantity, but when the store lacks the key it registers the item's
        ' dictionary under that key instead of creating an empty one.
        If _suppressQueueSelection Then Return
        Dim item = TryCast(dgQueue.SelectedItem, ColumnQueueItem)
        If item Is Nothing Then Return

        txtColKey.Text = item.DisplayName
        txtQuantity.Text = item.Quantity.ToString()
        _currentColKey = item.ColKey
        _currentQuantity = item.Quantity
        Me.Title = "Bố trí thép cột — " & item.DisplayName

        If Not _steelAllCols.ContainsKey(item.ColKey) Then
            _steelAllCols(item.ColKey) = item.SteelByStory
        End If

        RefreshStoryRows(item.ColKey)

        ' Same source-panel logic as RefreshSourceState, but judged on item.SteelByStory and
        ' tolerant of a Nothing dictionary.
        Dim hasDes = item.SteelByStory IsNot Nothing AndAlso
                     item.SteelByStory.Values.Any(Function(sd) sd.HasDesign)
        btnApplyDesign.IsEnabled = hasDes
        txtSourceColName.Text = If(hasDes, item.DisplayName, "(chưa bố trí)")
        txtSourceColName.Foreground = New SolidColorBrush(
            If(hasDes, System.Windows.Media.Color.FromRgb(&HF0, &HA5, &H0), System.Windows.Media.Color.FromRgb(&H8A, &H9B, &HB0)))

        ' Highlight cột được chọn trên canvas (nếu owner là KHUNG_BTCT_3D_WPF)
        Dim mainWin = TryCast(_ownerWindow, KHUNG_BTCT_3D_WPF)
        ' Highlighting happens only when the owner is a KHUNG_BTCT_3D_WPF; other owners skip it.
        If mainWin IsNot Nothing Then mainWin.HighlightColumn(item.ColKey)
    End Sub

    ' ── btnApplyDesign_Click: Áp dụng thiết kế cột NGUỒN → nhiều cột ─
    Private Sub btnApplyDesign_Click(sender As Object, e As RoutedEventArgs)
        ' Copies the current column's full story dictionary onto the columns the user ticks.
        ' Nothing happens when there is no current key.
        If String.IsNullOrEmpty(_currentColKey) Then Return

        Dim sourceColKey = _currentColKey
        Dim sourceSteel As Dictionary(Of String, SteelColumnStoryData) = Nothing
        If _steelAllCols.ContainsKey(sourceColKey) Then
            sourceSteel = _steelAllCols(sourceColKey)
        End If
        ' Re-checked here as well as by the button state.
        If sourceSteel Is Nothing OrElse Not sourceSteel.Values.Any(Function(sd) sd.HasDesign) Then
            Return
        End If

        ' DisplayName của cột nguồn
        Dim srcQItem = _queue.FirstOrDefault(Function(q) q.ColKey = sourceColKey)
        Dim sourceName = If(srcQItem IsNot Nothing, srcQItem.DisplayName, sourceColKey)

        ' ── Xây dựng list targets từ queue ──
        Dim targets = _queue.Where(Function(q) q.ColKey <> sourceColKey).ToList()
        If targets.Count = 0 Then
            MessageBox.Show("Không có cột nào khác để áp dụng.",
                            "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' ── Hiển thị dialog chọn cột đích (checkbox) ─────────────────────────
        Dim checkedKeys = ShowApplyDialog(sourceName, targets)
        ' Nothing means the dialog was cancelled or closed. An empty list cannot come back,
        ' because OK refuses an empty selection.
        If checkedKeys Is Nothing OrElse checkedKeys.Count = 0 Then Return

        ' ── Áp dụng cho từng cột được tick ────────────────────────────────────
        For Each ck In checkedKeys
            ' A target without storage gets a new inner dictionary before copying.
            If Not _steelAllCols.ContainsKey(ck) Then
                _steelAllCols(ck) = New Dictionary(Of String, SteelColumnStoryData)()
            End If
            Dim targetDict = _steelAllCols(ck)
            ' Each source story is copied into a fresh SteelColumnStoryData via CopyFrom, so
            ' targets do not share instances with the source. Stories that exist only in the
            ' target are kept. Example: the source has S1 and S2 and the target has S2 and S3;
            ' afterwards S1 and S2 match the source and S3 is unchanged.
            For Each kvp In sourceSteel
                Dim newSd = New SteelColumnStoryData()
                newSd.CopyFrom(kvp.Value)
                targetDict(kvp.Key) = newSd
            Next
            Dim qItem = _queue.FirstOrDefault(Function(q) q.ColKey = ck)
            ' Points the queue item at the store's dictionary so its status and later drawing use
            ' the copied data.
            If qItem IsNot Nothing Then qItem.SteelByStory = targetDict
        Next

        ' Statuses are recomputed before saving so that the grid matches the stored data.
        RefreshQueueStatus()

        ' The save is skipped when the owner is not a KHUNG_BTCT_3D_WPF.
        Dim owner = TryCast(_ownerWindow, KHUNG_BTCT_3D_WPF)
        If owner IsNot Nothing Then owner.SaveProjectNow()

        MessageBox.Show("Đã áp dụng thiết kế " & sourceName & " cho " & CStr(checkedKeys.Count) & " cột.",
                        "Hoàn tất", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    ' ── Dialog chọn cột đích (checkbox list) ─────────────────────────────────
    ' Trả về List(Of String) colKey được tick, hoặc Nothing nếu hủy
    Private Function ShowApplyDialog(sourceName As String,
                                     targets As List(Of ColumnQueueItem)) As List(Of String)
        ' Builds the target picker in code as a modal child of this window. It holds a select-all
        ' box, one checkbox per target carrying its column key in Tag, and OK and Cancel buttons.
        ' The caller gets the ticked keys from OK, otherwise Nothing.
        Dim dlg = New Window()
        dlg.Title = "Áp dụng thiết kế cột"
        dlg.Width = 380
        dlg.SizeToContent = SizeToContent.Height
        dlg.WindowStartupLocation = WindowStartupLocation.CenterOwner
        dlg.Owner = Me
        dlg.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&H2E, &H34, &H40))
        dlg.ResizeMode = ResizeMode.NoResize

        Dim sp = New StackPanel() With {.Margin = New Thickness(14)}

        ' Label mô tả
        sp.Children.Add(New TextBlock() With {
            .Text = $"Áp dụng thiết kế  {sourceName}  cho:",
            .Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&HB5, &HCF, &HFF)),
            .FontSize = 13, .FontWeight = FontWeights.Bold, .Margin = New Thickness(0, 0, 0, 8)
        })

        ' ScrollViewer chứa checkbox
        Dim scroll = New ScrollViewer() With {
            .MaxHeight = 320,
            .VerticalScrollBarVisibility = ScrollBarVisibility.Auto,
            .Margin = New Thickness(0, 0, 0, 10)
        }
        Dim listPanel = New StackPanel()

        ' CheckBox "Chọn tất cả"
        Dim chkAll = New CheckBox() With {
            .Content = "Chọn tất cả",
            .Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&HC0, &HC8, &HD8)),
            .FontWeight = FontWeights.Bold, .Margin = New Thickness(0, 0, 0, 6),
            .IsChecked = False
        }
        listPanel.Children.Add(chkAll)

        ' Separator
        listPanel.Children.Add(New Border() With {
            .Height = 1, .Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&H4A, &H55, &H68)),
            .Margin = New Thickness(0, 0, 0, 6)
        })

        ' CheckBox cho từng cột đích
        Dim chkList As New List(Of CheckBox)()
        For Each t In targets
            ' Targets that already have a design get a trailing check mark; if they are ticked,
            ' their matching stories are overwritten.
            Dim hasSteel = t.SteelByStory IsNot Nothing AndAlso t.SteelByStory.Values.Any(Function(sd) sd.HasDesign)
            Dim chk As New CheckBox() With {
                .Content = t.DisplayName & If(hasSteel, "  ✓", ""),
                .Tag = t.ColKey,
                .Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&HC0, &HC8, &HD8)),
                .Margin = New Thickness(4, 2, 0, 2),
                .IsChecked = False
            }
            listPanel.Children.Add(chk)
            chkList.Add(chk)
        Next

        ' Xử lý "Chọn tất cả"
        AddHandler chkAll.Checked, Sub(s, ev)
                                       For Each c In chkList
                                           c.IsChecked = True
                                       Next
                                   End Sub
        AddHandler chkAll.Unchecked, Sub(s, ev)
                                         For Each c In chkList
                                             c.IsChecked = False
                                         Next
                                     End Sub

        scroll.Content = listPanel
        sp.Children.Add(scroll)

        ' Nút OK / Hủy
        Dim btnPanel = New StackPanel() With {.Orientation = Orientation.Horizontal,
                                               .HorizontalAlignment = HorizontalAlignment.Right}
        Dim btnOk = New Button() With {
            .Content = "Áp dụng",
            .Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&H1E, &H6B, &H3A)),
            .Foreground = System.Windows.Media.Brushes.White, .BorderThickness = New Thickness(0),
            .Padding = New Thickness(14, 6, 14, 6), .Margin = New Thickness(0, 0, 6, 0),
            .Cursor = System.Windows.Input.Cursors.Hand
        }
        Dim btnCancel = New Button() With {
            .Content = "Hủy",
            .Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&H3A, &H4A, &H5A)),
            .Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(&HC0, &HC8, &HD8)),
            .BorderThickness = New Thickness(0),
            .Padding = New Thickness(14, 6, 14, 6),
            .Cursor = System.Windows.Input.Cursors.Hand
        }
        btnPanel.Children.Add(btnOk)
        btnPanel.Children.Add(btnCancel)
        sp.Children.Add(btnPanel)

        dlg.Content = sp

        ' Written only by the OK handler, so it stays Nothing when the dialog closes through
        ' Cancel or the title bar.
        Dim result As List(Of String) = Nothing

        AddHandler btnOk.Click, Sub(s, ev)
                                    ' Tag holds the column key set when the boxes were built. If
                                    ' nothing is ticked, the dialog stays open after the warning.
                                    Dim checked = chkList.Where(Function(c) c.IsChecked.Value) _
                                                                  .Select(Function(c) CStr(c.Tag)).ToList()
                                    If checked.Count = 0 Then
                                        MessageBox.Show("Vui lòng chọn ít nhất một cột.", "Thông báo",
                                                        MessageBoxButton.OK, MessageBoxImage.Warning)
                                        Return
                                    End If
                                    result = checked
                                    dlg.Close()
                                End Sub
        AddHandler btnCancel.Click, Sub(s, ev) dlg.Close()

        ' ShowDialog blocks until the dialog closes, so result is final when it is returned.
        dlg.ShowDialog()
        Return result
    End Function

    ' ── btnBoTriTang_Click ───────────────────────────────────────────
    Private Sub btnBoTriTang_Click(sender As Object, e As RoutedEventArgs)
        ' Opens the detail form for the story row whose button carries a StoryRowVM in Tag. An
        ' unset story starts from a new empty SteelColumnStoryData, which is stored only if the
        ' user confirms.
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        Dim row = TryCast(btn.Tag, StoryRowVM)
        If row Is Nothing Then Return

        ' Direct indexing relies on LoadCurrentColumn having created the inner dictionary for
        ' row.ColKey.
        Dim steelCol = _steelAllCols(row.ColKey)
        Dim existing As SteelColumnStoryData = Nothing
        steelCol.TryGetValue(row.StoryId, existing)
        If existing Is Nothing Then existing = New SteelColumnStoryData()

        Dim detailForm = New SteelColumnDetailForm()
        detailForm.Initialize(row.ColKey, row.StoryId, row.TenTang,
                              row.ColB, row.ColH, existing)
        detailForm.Owner = Me

        Dim res = detailForm.ShowDialog()
        If res = True Then
            ' Only a True dialog result writes data; Cancel or close leaves the store untouched.
            steelCol(row.StoryId) = detailForm.ResultData
            If detailForm.ApplyToUpperFloors Then
                ' Rows are walked in _currentRows order, and every row after the edited one
                ' receives detailForm.ResultData, while the edited row was stored just above.
                ' Example: with rows S1, S2 and S3, editing S2 also sets S3 and leaves S1 alone.
                Dim applyBelow = False
                For Each r In _currentRows
                    If applyBelow Then
                        steelCol(r.StoryId) = detailForm.ResultData
                        r.TrangThai = "✓ Đã bố trí"
                    End If
                    If r.StoryId = row.StoryId Then applyBelow = True
                Next
            End If
            ' Refreshes the story grid, the queue statuses and the source panel, so the column can
            ' be used as a copy source at once.
            row.TrangThai = "✓ Đã bố trí"
            dgStories.Items.Refresh()
            RefreshQueueStatus()
            RefreshSourceState(row.ColKey)
        End If
    End Sub

    ' ── Helper accessors ─────────────────────────────────────────────
    Private Function GetCurrentColKey() As String
        Return _currentColKey
    End Function

    Private Function GetCurrentQuantity() As Integer
        ' Reads the text box rather than _currentQuantity, so a value typed but not yet committed
        ' by LostFocus is used. TryParse leaves 0 on failure, so "abc", "0" and "-3" all give 1.
        Dim q As Integer = 1
        Integer.TryParse(txtQuantity.Text.Trim(), q)
        Return If(q < 1, 1, q)
    End Function

    ' ── txtColKey_LostFocus: đồng bộ DisplayName với queue ──────────
    Private Sub txtColKey_LostFocus(sender As Object, e As RoutedEventArgs)
        ' An empty entry is ignored and the old name stays in the queue. Only a queued column can
        ' be renamed; the title and queue grid then follow the new name.
        Dim newName = txtColKey.Text.Trim()
        If String.IsNullOrEmpty(newName) OrElse String.IsNullOrEmpty(_currentColKey) Then Return
        Dim qItem = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
        If qItem IsNot Nothing AndAlso qItem.DisplayName <> newName Then
            qItem.DisplayName = newName
            Me.Title = "Bố trí thép cột — " & newName
            dgQueue.Items.Refresh()
        End If
    End Sub

    ' ── txtQuantity_LostFocus: validate >= 1 + đồng bộ queue ───────
    Private Sub txtQuantity_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim q As Integer = 1
        Integer.TryParse(txtQuantity.Text.Trim(), q)
        ' Both statements after Then belong to the single-line If, so an invalid or non-positive
        ' entry such as "-2" or "x" resets the box to "1" and stores 1.
        If q < 1 Then q = 1 : txtQuantity.Text = "1"
        _currentQuantity = q
        ' The clamped value is written back to the queue item, so drawing all columns uses it.
        Dim qItem = _queue.FirstOrDefault(Function(x) x.ColKey = _currentColKey)
        If qItem IsNot Nothing Then
            qItem.Quantity = q
            dgQueue.Items.Refresh()
        End If
    End Sub

    ' ── btnVeNgay_Click ─────────────────────────────────────────────
    Private Sub btnVeNgay_Click(sender As Object, e As RoutedEventArgs)
        ' Kiểm tra bản quyền
        Dim _activeMain As New Active_main()
        ' If Kiem_Tra_Ban_Quyen99 returns False, the Active_main dialog is shown modally through
        ' AutoCAD and nothing is drawn.
        If _activeMain.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(_activeMain)
            Return
        End If

        ' Xác định cột đang xem/chọn trong form bố trí
        Dim colKey = GetCurrentColKey()
        ' Draws only the column on screen, whether or not it is queued, and only if at least one
        ' of its stories has a design.
        If String.IsNullOrEmpty(colKey) OrElse Not _steelAllCols.ContainsKey(colKey) Then
            Return
        End If

        Dim steelCol = _steelAllCols(colKey)
        If Not steelCol.Values.Any(Function(s) s.HasDesign) Then
            MessageBox.Show("Vui lòng bố trí thép ít nhất 1 tầng trước khi vẽ.",
                            "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' The quantity comes from the text box, so an uncommitted edit is honoured, while the
        ' queue item keeps its old quantity until LostFocus.
        Dim qty = GetCurrentQuantity()

        ' Lấy DisplayName từ queue
        Dim qItem = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
        Dim disp = If(qItem IsNot Nothing, qItem.DisplayName, colKey)

        ' Vẽ đúng 1 cột này
        Dim cKeys = New List(Of String) From {colKey}
        ' DrawColumns takes the multi-column shape, so a single-entry list and dictionaries are
        ' built for this one key.
        Dim qty2 = New Dictionary(Of String, Integer) From {{colKey, qty}}
        Dim sd = New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)) From {{colKey, steelCol}}
        Dim disp2 = New Dictionary(Of String, String) From {{colKey, disp}}
        DrawColumns(cKeys, sd, qty2, disp2)
    End Sub

    ' ── btnThemVaoDanhSach_Click ─────────────────────────────────────
    Private Sub btnThemVaoDanhSach_Click(sender As Object, e As RoutedEventArgs)
        ' Queues the current column with the name and quantity now in the boxes, and an empty name
        ' falls back to the column key. A column with no designed story, or one already queued, is
        ' refused.
        Dim displayName = txtColKey.Text.Trim()
        Dim qty = GetCurrentQuantity()

        If String.IsNullOrEmpty(_currentColKey) OrElse Not _steelAllCols.ContainsKey(_currentColKey) Then Return
        Dim steelCol = _steelAllCols(_currentColKey)
        If Not steelCol.Values.Any(Function(s) s.HasDesign) Then
            MessageBox.Show("Vui lòng bố trí thép ít nhất 1 tầng trước khi thêm vào danh sách.",
                            "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Kiểm tra trùng
        If _queue.Any(Function(q) q.ColKey = _currentColKey) Then
            MessageBox.Show("Cột này đã có trong danh sách.", "Thông báo",
                            MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Status is set directly because the HasDesign check above has already passed;
        ' SteelByStory shares the store's dictionary.
        _queue.Add(New ColumnQueueItem With {
            .ColKey = _currentColKey,
            .DisplayName = If(String.IsNullOrEmpty(displayName), _currentColKey, displayName),
            .Quantity = qty,
            .TrangThai = "✓ Đã bố trí",
            .SteelByStory = steelCol
        })
        RefreshQueue()
    End Sub

    ' ── btnXoaQueue_Click ────────────────────────────────────────────
    Private Sub btnXoaQueue_Click(sender As Object, e As RoutedEventArgs)
        ' Removes only the queue entry; the column's reinforcement stays in _steelAllCols and
        ' reappears if the column is queued again.
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        Dim item = TryCast(btn.Tag, ColumnQueueItem)
        If item Is Nothing Then Return

        _queue.Remove(item)
        RefreshQueue()
    End Sub

    ' ── btnVeTatCa_Click ────────────────────────────────────────────
    Private Sub btnVeTatCa_Click(sender As Object, e As RoutedEventArgs)
        ' Kiểm tra bản quyền
        Dim _activeMain As New Active_main()
        If _activeMain.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(_activeMain)
            Return
        End If

        ' Chỉ vẽ các cột ĐÃ bố trí thép (HasDesign)
        Dim qualified = _queue.Where(Function(q) q.SteelByStory.Values.Any(Function(sd) sd.HasDesign)).ToList()
        ' Queued columns with no designed story are left out without notice when at least one
        ' other column qualifies.
        If qualified.Count = 0 Then
            MessageBox.Show("Không có cột nào đã bố trí thép trong danh sách.",
                            "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Keys, quantities and display names all come from the same filtered list in queue order,
        ' so DrawColumns receives matching entries.
        Dim cKeys = qualified.Select(Function(q) q.ColKey).ToList()
        Dim qty = qualified.ToDictionary(Function(q) q.ColKey, Function(q) q.Quantity)
        Dim disp = qualified.ToDictionary(Function(q) q.ColKey, Function(q) q.DisplayName)
        Dim sd2 As New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))

        For Each q In qualified
            sd2(q.ColKey) = q.SteelByStory
        Next

        DrawColumns(cKeys, sd2, qty, disp)
    End Sub

    ' ── DrawColumns ──────────────────────────────────────────────────
    Private Sub DrawColumns(colKeys As List(Of String),
                            steelDict As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)),
                            quantities As Dictionary(Of String, Integer),
                            Optional displayNames As Dictionary(Of String, String) = Nothing)

        ' The scale defaults to 25; TryParse writes 0 on bad input, which the next check turns
        ' back into 25.
        Dim scale As Double = 25
        Double.TryParse(txtScale.Text.Trim(), scale)
        If scale <= 0 Then scale = 25

        ' Lấy MdiActiveDocument
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Without an active AutoCAD document the method returns before hiding any window.
        If doc Is Nothing Then Exit Sub

        ' Ẩn form chính và form này trước khi vẽ
        If _ownerWindow IsNot Nothing Then _ownerWindow.Hide()
        ' Both windows stay hidden while drawing and are shown again in Finally, even when drawing
        ' throws.
        Me.Hide()

        Try
            ' Parameters are written first; PopulateForDraw then receives the grid, members, keys,
            ' steel and quantities, and the labels and settings below are applied after it.
            WriteDrawParamsToRegistry(steelDict)
            SteelColumnBridge.PopulateForDraw(_grid, _members, colKeys, steelDict, quantities)

            If displayNames IsNot Nothing Then
                ' Data_Column_List(i) is paired with colKeys(i - 1), so the list is read as
                ' 1-based in colKeys order. A missing or empty display name leaves that entry's
                ' A_Label unchanged here.
                Dim n = colKeys.Count
                For i = 1 To n
                    Dim dn As String = Nothing
                    If displayNames.TryGetValue(colKeys(i - 1), dn) AndAlso Not String.IsNullOrEmpty(dn) Then
                        Ve_Cot.molSYS_VAR.Data_Column_List(i).A_Label = dn
                    End If
                Next
            End If

            ' TextH theo tỷ lệ
            Dim txtH As Double
            ' All three text heights are 2.5 × scale, so a scale of 25 gives 62.5. The scale
            ' itself is also stored in SYS_Ti_Le_Mat_Dung and sxc_TyLe1.
            txtH = scale * 2.5
            Ve_Cot.mdl6.SYS_D_TextH_SMc = CDec(txtH) : Ve_Cot.mdl6.SYS_D_TextH_BIGc = CDec(txtH) : Ve_Cot.mdl6.SYS_D_TextH_MIDc = CDec(txtH)
            Ve_Cot.mdl6.SYS_Ti_Le_Mat_Dung = CDec(scale)
            mdl_setup_sxcad.sxc_TyLe1 = scale

            ' SYS_DESIGN_Stirrup_A_Sub (đai bổ sung) từ steel data
            Dim firstSd = steelDict.Values.SelectMany(Function(d) d.Values).FirstOrDefault(Function(sd) sd.HasDesign)
            ' The first designed story across all columns, in dictionary order, supplies SubA for
            ' every column drawn.
            If firstSd IsNot Nothing Then Ve_Cot.molSYS_VAR.SYS_DESIGN_Stirrup_A_Sub = firstSd.Stirrup.SubA

            ' DimStyle names
            Ve_Cot.mdl6.SYS_DIM_STYLE = mdl_setup_sxcad.SYS_DIMSTYLE_SXC & CInt(scale).ToString()
            ' Style names append the integer scale: with a scale of 25 they become
            ' SYS_DIMSTYLE_SXC & "25" and that name & ".25". CInt rounds half to even, so a scale
            ' of 12.5 gives 12.
            Ve_Cot.mdl6.SYS_DIMSTYLE_SUBcc = Ve_Cot.mdl6.SYS_DIM_STYLE & "." & CInt(scale).ToString()

            ' The document lock is held while setup, dimension styles and drawing run, and Using
            ' releases it even on error.
            Using doc.LockDocument()
                ' Gọi hàm khởi tạo của sxCAD
                mdl_setup_sxcad.Khoi_Tao_sxcad()
                mdl_setup_sxcad.Khoi_Tao_Dim_Style(CInt(scale))
                mdl2.Create_Dim_Style_Subc(CInt(scale))

                Draw_Column_Type3s.Draw_Column_Type3_Ex(scale, False)

                ' CECOLOR is reset to BYLAYER after drawing, while the lock is still held.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CECOLOR", "BYLAYER")
            End Using

        Catch ex As Exception
            MessageBox.Show("Lỗi vẽ: " & ex.Message, "Lỗi",
                            MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Hiện lại form này và form chính
            Me.Show()
            If _ownerWindow IsNot Nothing Then _ownerWindow.Show()
        End Try
    End Sub

    ' ── WriteDrawParamsToRegistry ────────────────────────────────────
    ' Ghi tham số vẽ vào registry
    Private Sub WriteDrawParamsToRegistry(steelDict As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)))
        ' All values are written as strings under one path. A Nullable IsChecked prints as "True"
        ' or "False", or as an empty string when unset.
        Dim path = "ByDemands\NT\TKC"
        Ve_Cot.Regs.Set(path, "radVTNT_Chan_Cot", rdoNoiChan.IsChecked.ToString(), Nothing)
        Ve_Cot.Regs.Set(path, "cbNoiThepSole", chkSole.IsChecked.ToString(), Nothing)
        Ve_Cot.Regs.Set(path, "rCotBien", rdoCotBien.IsChecked.ToString(), Nothing)

        Dim dNoi As Integer = 30
        ' TryParse writes 0 on failure, so a non-numeric entry is set back to 30.
        If Not Integer.TryParse(txtDNoi.Text.Trim(), dNoi) Then dNoi = 30
        Ve_Cot.Regs.Set(path, "txtKhoangNoiThep", dNoi.ToString(), Nothing)

        Dim l2Moi As Integer = 0
        ' A non-numeric L2 entry is written as 0, because TryParse leaves 0 on failure and no
        ' default is restored.
        Integer.TryParse(txtL2MoiNoi.Text.Trim(), l2Moi)
        Ve_Cot.Regs.Set(path, "L2MoiNoi", l2Moi.ToString(), Nothing)

        ' Khoảng cách đai lấy từ tầng đã bố trí đầu tiên
        Dim firstSd = steelDict.Values.SelectMany(Function(d) d.Values).FirstOrDefault(Function(sd) sd.HasDesign)
        ' Stirrup spacings come from the first designed story; with no design the defaults are
        ' 100, 200 and 400.
        Ve_Cot.Regs.Set(path, "aDauCot", If(firstSd IsNot Nothing, firstSd.Stirrup.A1, 100).ToString(), Nothing)
        Dim aChan As Integer = If(firstSd IsNot Nothing, firstSd.Stirrup.A3, 0)
        ' A zero A3 falls back to A1, so A1 = 100 and A3 = 0 write aChanCot = 100; with no design,
        ' aChanCot is also 100.
        If aChan = 0 Then aChan = If(firstSd IsNot Nothing, firstSd.Stirrup.A1, 100)
        Ve_Cot.Regs.Set(path, "aChanCot", aChan.ToString(), Nothing)
        Ve_Cot.Regs.Set(path, "aGiuaCot", If(firstSd IsNot Nothing, firstSd.Stirrup.A2, 200).ToString(), Nothing)
        Ve_Cot.Regs.Set(path, "aBoSung", If(firstSd IsNot Nothing, firstSd.Stirrup.SubA, 400).ToString(), Nothing)
    End Sub

    Private Sub btnDong_Click(sender As Object, e As RoutedEventArgs)
        ' Hiding keeps the instance and its queue for the next LoadColumn or LoadAllColumns.
        Me.Hide()   ' Ẩn form, không đóng hẳn
    End Sub

    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        ' Cancelling turns every close request into a hide, so the same instance can be shown
        ' again with its state intact.
        e.Cancel = True
        Me.Hide()   ' Ẩn thay vì đóng
    End Sub

End Class
End Namespace
