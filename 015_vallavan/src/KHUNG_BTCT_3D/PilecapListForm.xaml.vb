' Keeps an editable list of pile-cap foundations, one row per column key, and exports their
' reinforcement details into the active AutoCAD drawing. LoadAllColumns rebuilds the list from the
' keys the owner form supplies, carrying over names, quantities and design flags already entered.
' Editing, design, apply-to-others and delete actions all work on the shared _queue and track the
' current row by _currentColKey rather than by grid index. Both export buttons hide the window,
' ask for an insertion point, write each foundation's data to one reused pfd.arx file, draw it
' through HelpPFD.Draw_Main and finally draw a combined steel table.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Data
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports vallavan.Mat_Bang_Dam
Imports Color = System.Windows.Media.Color

Namespace KHUNG_BTCT_3D

Partial Public Class PilecapListForm
    Inherits Window

    ''' <summary>
    ''' Ordered rows shown in dgQueue; the grid is bound to this same list, so any change here needs
    ''' RefreshQueueGrid to appear.
    ''' </summary>
    Private _queue As New List(Of PilecapQueueItem)
    ''' <summary>
    ''' Key of the row loaded into the side panel; empty means no row is current, which makes the
    ''' edit handlers do nothing.
    ''' </summary>
    Private _currentColKey As String = ""
    ''' <summary>
    ''' Owner form that supplies design status, opens detail forms, highlights and applies designs;
    ''' every per-foundation action goes through it.
    ''' </summary>
    Private _khungForm As KHUNG_BTCT_3D_WPF

    ''' <summary>
    ''' The owner form must not be Nothing, because selection, load and export paths call it without
    ''' checking.
    ''' </summary>
    Public Sub New(khungForm As KHUNG_BTCT_3D_WPF)
        InitializeComponent()
        _khungForm = khungForm
    End Sub

    ' Load tất cả cột 6B vào queue (không reset tên móng đã đặt thủ công)
    Public Sub LoadAllColumns(allKeys As List(Of KeyValuePair(Of String, String)),
                              Optional preSelectColKey As String = "")
        ' Lưu tên & số lượng & trạng thái thiết kế cũ
        Dim savedNames As New Dictionary(Of String, String)
        ' The three snapshots are keyed by ColKey so user edits survive a reload, even when keys
        ' come back in a different order.
        Dim savedQty As New Dictionary(Of String, Integer)
        Dim savedDesign As New Dictionary(Of String, Boolean)
        For Each it In _queue
            savedNames(it.ColKey) = it.DisplayName
            savedQty(it.ColKey) = it.Quantity
            savedDesign(it.ColKey) = it.HasDesign
        Next

        ' Keys absent from allKeys are dropped here, and their saved values are lost with them.
        _queue.Clear()
        ' Counts OBL keys in allKeys order and is incremented before naming, so the first OBL key
        ' is numbered 01. It advances even when a saved name is reused, keeping numbering tied to
        ' position.
        Dim oblSeq As Integer = 0   ' đếm móng bo
        For Each kv In allKeys
            Dim ck = kv.Key
            If ck.StartsWith("OBL:") Then oblSeq += 1
            ' Giữ tên cũ nếu đã đặt, nếu không generate
            Dim savedName As String = Nothing
            ' A saved name is kept only when it is non-empty; otherwise a name is generated, e.g.
            ' the third OBL key becomes "MC-03".
            Dim name = If(savedNames.TryGetValue(ck, savedName) AndAlso Not String.IsNullOrEmpty(savedName),
                          savedName, GenerateMongName(ck, oblSeq))
            ' New keys start with quantity 1.
            Dim savedQtyVal As Integer = 1
            Dim qty = If(savedQty.TryGetValue(ck, savedQtyVal), savedQtyVal, 1)
            Dim hasDesign As Boolean = False
            Dim savedHasDesign As Boolean
            ' The design flag is asked of the owner form only for keys not seen before; known keys
            ' keep their cached flag until RefreshDesignStatus is called.
            hasDesign = If(savedDesign.TryGetValue(ck, savedHasDesign), savedHasDesign,
                                   _khungForm.HasFoundationDesign(ck))
            _queue.Add(New PilecapQueueItem() With {.ColKey = ck, .DisplayName = name, .Quantity = qty, .HasDesign = hasDesign})
        Next

        RefreshQueueGrid()

        ' Re-selects the requested key, or else the previously current one, or else the first row.
        ' Setting SelectedIndex raises SelectionChanged, which loads the side panel.
        Dim targetKey = If(String.IsNullOrEmpty(preSelectColKey), _currentColKey, preSelectColKey)
        Dim idx = _queue.FindIndex(Function(q) q.ColKey = targetKey)
        ' The trailing If belongs to the Else branch, so index 0 is chosen only when the target
        ' key is missing and the list is not empty.
        If idx >= 0 Then dgQueue.SelectedIndex = idx Else If _queue.Count > 0 Then dgQueue.SelectedIndex = 0
    End Sub

    ' Cập nhật trạng thái thiết kế cho 1 móng sau khi form chi tiết đóng
    Public Sub RefreshDesignStatus(colKey As String)
        ' Unknown keys are ignored, e.g. a row the user has already deleted.
        Dim item = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
        If item IsNot Nothing Then
            item.HasDesign = _khungForm.HasFoundationDesign(colKey)
            RefreshQueueGrid()
        End If
    End Sub

    ' Sinh tên: móng đơn = "MC-{colkey_no_dash}" | móng bo = "MC-01","MC-02"...
    Private Shared Function GenerateMongName(colKey As String, Optional oblSeq As Integer = 0) As String
        ' OBL keys are numbered by their given sequence, so "MC-" plus oblSeq 3 gives "MC-03".
        ' Other keys lose their dashes, so a key "A-1" gives "MC-A1".
        If colKey.StartsWith("OBL:") Then
            Return "MC-" & oblSeq.ToString("00")
        End If
        Return "MC-" & colKey.Replace("-", "")
    End Function

    Private Sub RefreshQueueGrid()
        ' List(Of T) raises no change notifications, so clearing and re-setting ItemsSource is
        ' what makes the grid re-read the rows. This also clears the selection, which is why
        ' callers re-select afterwards.
        dgQueue.ItemsSource = Nothing
        dgQueue.ItemsSource = _queue
    End Sub

    ' ── Chọn dòng → load vào panel nhỏ bên phải ────────────────────────────────
    Private Sub LoadCurrentItem(item As PilecapQueueItem)
        ' Stores the key rather than the index, so later handlers find the row again even after a
        ' refresh.
        _currentColKey = item.ColKey
        txtMongKey.Text = item.DisplayName
        txtQuantity.Text = item.Quantity.ToString()
    End Sub

    Private Sub dgQueue_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' SelectedItem is Nothing while a refresh is resetting ItemsSource; returning here keeps
        ' the panel and the drawing highlight unchanged.
        Dim item = TryCast(dgQueue.SelectedItem, PilecapQueueItem)
        If item Is Nothing Then Return
        LoadCurrentItem(item)
        ' Highlight móng đang chọn trên bản vẽ
        _khungForm.HighlightFoundation(item.ColKey)
        ' Update panel thiết kế nguồn cho áp dụng
        Dim hasDesign = item.HasDesign
        ' Apply is offered only when the selected row has a design, and btnApplyDesign_Click
        ' checks this again.
        btnApplyDesign.IsEnabled = hasDesign
        txtSourceName.Text = If(hasDesign, item.DisplayName, "(chưa thiết kế)")
        txtSourceName.Foreground = New SolidColorBrush(
            If(hasDesign, Color.FromRgb(&HF0, &HA5, &H0), Color.FromRgb(&H8A, &H9B, &HB0)))
    End Sub

    ' ── Đặt tên móng ──────────────────────────────────────────────────────────
    Private Sub txtMongKey_LostFocus(sender As Object, e As RoutedEventArgs)
        ' Runs when the name box loses focus. The item is looked up by key because the row may
        ' have been deleted while the box had focus.
        If String.IsNullOrEmpty(_currentColKey) Then Return
        Dim item = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
        If item Is Nothing Then Return
        Dim nm = txtMongKey.Text.Trim()
        ' An empty name reverts to the generated one. For OBL rows the sequence counts OBL keys up
        ' to and including this row, e.g. the second OBL row gets "MC-02".
        If String.IsNullOrEmpty(nm) Then nm = GenerateMongName(_currentColKey, _queue.Take(_queue.IndexOf(item) + 1).Count(Function(q) q.ColKey.StartsWith("OBL:")))
        ' The custom name is kept in the queue and is what LoadAllColumns later preserves.
        item.DisplayName = nm
        RefreshQueueGrid()
        ' The refresh cleared the selection, so the row is found again by key.
        Dim idx = _queue.FindIndex(Function(q) q.ColKey = _currentColKey)
        If idx >= 0 Then dgQueue.SelectedIndex = idx
    End Sub

    ' ── Nhập số lượng ──────────────────────────────────────────────────────────
    Private Sub txtQuantity_LostFocus(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(_currentColKey) Then Return
        Dim item = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
        If item Is Nothing Then Return
        Dim qty As Integer = 1
        ' Non-numeric, zero or negative input becomes 1, e.g. "abc" or "0" both store 1. The text
        ' box is rewritten so the user sees the corrected value.
        If Not Integer.TryParse(txtQuantity.Text, qty) OrElse qty < 1 Then qty = 1
        item.Quantity = qty
        txtQuantity.Text = qty.ToString()
        RefreshQueueGrid()
        Dim idx = _queue.FindIndex(Function(q) q.ColKey = _currentColKey)
        If idx >= 0 Then dgQueue.SelectedIndex = idx
    End Sub

    ' ── Thiết kế (mở form chi tiết) ───────────────────────────────────────────
    Private Sub btnThietKe_Click(sender As Object, e As RoutedEventArgs)
        ' The button's Tag is the row's PilecapQueueItem, so the row clicked is used even if it is
        ' not the selected one.
        Dim item = TryCast(DirectCast(sender, Button).Tag, PilecapQueueItem)
        If item Is Nothing Then Return
        dgQueue.SelectedItem = item
        _currentColKey = item.ColKey
        ' Only opens the detail form; the row's HasDesign flag changes when
        ' RefreshDesignStatus(colKey) is called for it.
        _khungForm.OpenPilecapDetailForm(item.ColKey, item.DisplayName)
    End Sub

    ' ── Áp dụng thiết kế từ item đang chọn cho các item khác ──────────────
    Private Sub btnApplyDesign_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(_currentColKey) Then Return
        Dim srcItem = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
        ' A source needs HasDesign; a source without a design is silently ignored.
        If srcItem Is Nothing OrElse Not srcItem.HasDesign Then Return
        ' Lấy danh sách móng đích (tất cả trừ móng nguồn)
        Dim targets = _queue.Where(Function(q) q.ColKey <> _currentColKey).ToList()
        If targets.Count = 0 Then
            MessageBox.Show("Không có móng nào khác để áp dụng.", "Thông báo",
                            MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        Dim selectedKeys = ShowApplyDialog(srcItem.DisplayName, targets)
        ' Nothing means the dialog was cancelled or closed; the OK handler never returns an empty
        ' list.
        If selectedKeys Is Nothing OrElse selectedKeys.Count = 0 Then Return
        _khungForm.ApplyFoundationDesign(_currentColKey, selectedKeys)
        For Each ck In selectedKeys
            Dim it = _queue.FirstOrDefault(Function(q) q.ColKey = ck)
            ' Targets are marked designed locally rather than re-queried, so the flags match what
            ' ApplyFoundationDesign was asked to do.
            If it IsNot Nothing Then it.HasDesign = True
        Next
        RefreshQueueGrid()
        Dim srcIdx = _queue.FindIndex(Function(q) q.ColKey = _currentColKey)
        If srcIdx >= 0 Then dgQueue.SelectedIndex = srcIdx
        MessageBox.Show("Đã áp dụng thiết kế " & srcItem.DisplayName & " cho " &
                        selectedKeys.Count & " móng.", "Hoàn tất",
                        MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    ' ── Hộp thoại chọn móng đích ──────
    Private Function ShowApplyDialog(sourceName As String,
                                     targets As List(Of PilecapQueueItem)) As List(Of String)
        ' The dialog is built in code and owned by this window so it centres over it and stays
        ' modal to it.
        Dim dlg As New Window() With {
            .Title = "Áp dụng thiết kế",
            .Width = 380, .SizeToContent = SizeToContent.Height,
            .WindowStartupLocation = WindowStartupLocation.CenterOwner,
            .Owner = Me,
            .Background = New SolidColorBrush(Color.FromRgb(&H2E, &H34, &H40)),
            .ResizeMode = ResizeMode.NoResize
        }
        Dim sp = New StackPanel() With {.Margin = New Thickness(14)}
        sp.Children.Add(New TextBlock() With {
            .Text = "Áp dụng thiết kế  " & sourceName & "  cho:",
            .Foreground = New SolidColorBrush(Color.FromRgb(&HB5, &HCF, &HFF)),
            .FontSize = 13, .FontWeight = FontWeights.Bold,
            .Margin = New Thickness(0, 0, 0, 8)
        })
        ' Danh sách checkbox có thể scroll
        Dim listPanel As New StackPanel()
        ' Scrolls beyond 320 units of height so long lists keep the buttons in view.
        Dim scroll As New ScrollViewer() With {
            .MaxHeight = 320, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto,
            .Margin = New Thickness(0, 0, 0, 10)
        }
        scroll.Content = listPanel

        ' Checkbox "Chọn tất cả" đặt trên cùng
        Dim selectAll As New CheckBox() With {
            .Content = "Chọn tất cả",
            .Foreground = New SolidColorBrush(Color.FromRgb(&HC0, &HC8, &HD8)),
            .FontWeight = FontWeights.Bold,
            .Margin = New Thickness(0, 0, 0, 6),
            .IsChecked = False
        }
        listPanel.Children.Add(selectAll)

        ' Đường phân cách
        listPanel.Children.Add(New Border() With {
            .Height = 1, .Background = New SolidColorBrush(Color.FromRgb(&H4A, &H55, &H68)),
            .Margin = New Thickness(0, 0, 0, 6)
        })

        Dim checkBoxes As New List(Of CheckBox)()
        For Each item In targets
            ' Tag holds the ColKey that OK collects; the check mark flags targets that already
            ' have a design.
            Dim chk As New CheckBox() With {
                .Content = item.DisplayName & If(item.HasDesign, "  ✓", ""),
                .Tag = item.ColKey,
                .Foreground = New SolidColorBrush(Color.FromRgb(&HC0, &HC8, &HD8)),
                .Margin = New Thickness(4, 2, 0, 2),
                .IsChecked = False
            }
            listPanel.Children.Add(chk)
            checkBoxes.Add(chk)
        Next

        ' Xử lý "Chọn tất cả"
        AddHandler selectAll.Checked, Sub(s, ev)
                                          For Each chk In checkBoxes : chk.IsChecked = True : Next
                                      End Sub
        AddHandler selectAll.Unchecked, Sub(s, ev)
                                            For Each chk In checkBoxes : chk.IsChecked = False : Next
                                        End Sub

        sp.Children.Add(scroll)

        ' Nút Áp dụng / Hủy
        Dim pnl = New StackPanel() With {.Orientation = Orientation.Horizontal,
                                          .HorizontalAlignment = HorizontalAlignment.Right}
        Dim btnOk = New Button() With {
            .Content = "Áp dụng",
            .Background = New SolidColorBrush(Color.FromRgb(&H1E, &H6B, &H3A)),
            .Foreground = Brushes.White,
            .BorderThickness = New Thickness(0), .Padding = New Thickness(14, 6, 14, 6),
            .Margin = New Thickness(0, 0, 6, 0), .Cursor = Cursors.Hand
        }
        Dim btnCancel = New Button() With {
            .Content = "Hủy",
            .Background = New SolidColorBrush(Color.FromRgb(&H3A, &H4A, &H5A)),
            .Foreground = New SolidColorBrush(Color.FromRgb(&HC0, &HC8, &HD8)),
            .BorderThickness = New Thickness(0), .Padding = New Thickness(14, 6, 14, 6),
            .Cursor = Cursors.Hand
        }
        pnl.Children.Add(btnOk) : pnl.Children.Add(btnCancel)
        sp.Children.Add(pnl)
        dlg.Content = sp

        ' Stays Nothing unless OK succeeds, so closing with Cancel or the title bar returns
        ' Nothing.
        Dim result As List(Of String) = Nothing
        AddHandler btnOk.Click, Sub(s, ev)
                                    Dim selected As New List(Of String)()
                                    For Each chk In checkBoxes
                                        If chk.IsChecked = True Then selected.Add(CStr(chk.Tag))
                                    Next
                                    ' At least one target is required; the dialog stays open after
                                    ' the warning.
                                    If selected.Count = 0 Then
                                        MessageBox.Show("Vui lòng chọn ít nhất một móng.", "Thông báo",
                                                        MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                        Return
                                    End If
                                    result = selected
                                    dlg.Close()
                                End Sub
        AddHandler btnCancel.Click, Sub(s, ev) dlg.Close()
        ' ShowDialog blocks until the dialog closes, so result has been set by the time it is
        ' returned.
        dlg.ShowDialog()
        Return result
    End Function

    ' ── Xóa ───────────────────────────────────────────────────────────────────

    Private Sub btnXoaQueue_Click(sender As Object, e As RoutedEventArgs)
        ' Same Tag pattern as the design button: the row clicked, not the selected row.
        Dim item = TryCast(DirectCast(sender, Button).Tag, PilecapQueueItem)
        If item Is Nothing Then Return
        Dim r = MessageBox.Show("Xóa móng """ & item.DisplayName & """ khỏi danh sách?", "Xác nhận",
                                MessageBoxButton.YesNo, MessageBoxImage.Question)
        If r <> MessageBoxResult.Yes Then Return
        _queue.Remove(item)
        ' Clears the current key so later edits and Apply cannot target the removed row. A later
        ' LoadAllColumns that still lists this key adds it back with a generated name and quantity
        ' 1.
        If _currentColKey = item.ColKey Then _currentColKey = ""
        RefreshQueueGrid()
    End Sub

    ' Nút chính: Xuất chi tiết tự động từ bản vẽ (TongHopMongCoc)
    Private Sub btnXuatChiTietTuBanVe_Click(sender As Object, e As RoutedEventArgs)
        ' Builds details from foundation data stored on the drawing itself rather than from the
        ' queue.
        Try
            Dim DT = Ve3DMongCocExts.TongHopMongCoc()
            If DT.Count = 0 Then
                MessageBox.Show(
                    "Không tìm thấy móng nào trên bản vẽ." & vbLf &
                    "(Cần có polyline viền đài với XData MONGCOC_SXCAD.TH)",
                    "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If
            ' An entry counts as designed only with more than three data lines; entries with three
            ' or fewer are skipped in the loop as well.
            If Not DT.Any(Function(m) m.Datas.Count > 3) Then
                MessageBox.Show(
                    "Tìm thấy " & DT.Count & " loại móng nhưng không có dữ liệu thiết kế." & vbLf &
                    "Vui lòng vẽ lại mặt bằng móng sau khi đã thiết kế xong để lưu XData đầy đủ.",
                    "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If

            ' Hidden so the user can pick a point in the drawing; the Finally block shows it again
            ' on every path.
            Me.Hide()

            Dim Pkd = molDRAW_ORG2.Get_Point2(vbLf & "Chọn điểm chèn chi tiết móng: ")

            Dim ListInforCK As New List(Of CauKienInfor)
            Dim pfdPath As String = molFunc2.Return_App_Path2 & "Data\pfd.arx"
            ' Makes sure the Data folder exists before the first write.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(pfdPath))

            ' Khởi tạo dữ liệu nếu chưa có
            If molSYS_VAR2.Data_Pilecap_Table Is Nothing Then
                ' Data_Format is run only when the pile-cap table has not been set up, so the
                ' label and ly lookups below have a table to read.
                Dim cmdInit As New myCommand2() : cmdInit.Data_Format()
            End If

            Dim acDoc1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' The document is locked for the whole loop because every detail and the final table
            ' write to the drawing.
            Using acDoc1.LockDocument

                For Each M In DT
                    If M.Datas.Count > 3 Then
                        ' Each foundation's lines overwrite the one shared file, which
                        ' File_Open_Ex then loads; this order has to stay per foundation.
                        IO.File.WriteAllLines(pfdPath, M.Datas)

                        Dim flagLoaded = False
                        molFile2.File_Open_Ex(pfdPath, flagLoaded)
                        ' When loading fails, nothing is drawn and the insertion point does not
                        ' move, so the next foundation goes in the same spot.
                        If flagLoaded = False Then Continue For

                        molSYS_VAR2.TuyenTinh = False

                        Dim Cauki2 = HelpPFD.Draw_Main(Pkd.X, Pkd.Y)

                        If Cauki2 IsNot Nothing AndAlso Cauki2.Steels.Any Then
                            ' Uses the loaded table's label when it has rows, otherwise the
                            ' foundation's own name.
                            Cauki2.TenCK = If(molSYS_VAR2.Data_Pilecap_Table.Rows.Count > 0,
                                              CStr(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("label")), M.Name)
                            Dim sl = M.Count
                            Cauki2.SoluongCK = sl.ToString()
                            For Each S In Cauki2.Steels
                                ' Per-foundation bar counts are multiplied by the number of
                                ' identical foundations, e.g. 8 bars × M.Count 3 gives 24; text
                                ' that does not parse counts as 0.
                                S.SLA = (mdl_MatBangLuoi.ToDouble(S.SLA, 0) * sl).ToString()
                            Next
                            ListInforCK.Add(Cauki2)
                        End If

                        Dim Delta_X = 10000
                        Dim Ly = If(molSYS_VAR2.Data_Pilecap_Table.Rows.Count > 0,
                                   CDbl(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("ly")), 2000)
                        ' Moves the next insertion point down by the cap's ly plus 10000, e.g. ly
                        ' 2000 moves it 12000 down. The fallback of 2000 is used when the table
                        ' has no rows.
                        Pkd = Pkd.Move(0, -(Ly + Delta_X), 0)
                    End If
                Next

                ' One combined table is drawn only if at least one foundation produced steel.
                If ListInforCK.Count > 0 Then TongHopBlockSteels.DrawTable(ListInforCK)
            End Using
        Catch ex As Exception
            MessageBox.Show("Lỗi xuất chi tiết từ bản vẽ:" & vbLf & ex.Message, "Lỗi",
                            MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            Me.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Exports from the queue's own design data, merging rows with identical designs into one
    ''' detail.
    ''' </summary>
    Private Sub btnXuatTuDanhSach_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Lấy dữ liệu thiết kế của từng móng trong danh sách
            Dim queueWithData = _queue.
                Select(Function(q) New With {.Item = q, .Fd = If(q.HasDesign, _khungForm.GetFoundationDesign(q.ColKey), Nothing)}).
                ToList()

            ' Rows without a design carry Nothing; the export needs at least one designed row.
            If Not queueWithData.Any(Function(x) x.Fd IsNot Nothing) Then
                MessageBox.Show(
                    "Chưa có móng nào được thiết kế trong danh sách." & vbLf &
                    "Nhấn nút '✏ Sửa' để mở form thiết kế móng trước.",
                    "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If

            ' Nhóm theo design: móng có cùng kích thước/cấu trúc chi tiết thì đưa chung 1 nhóm
            ' Thứ tự nhóm: theo thứ tự xuất hiện đầu tiên trong queue; móng chưa thiết kế luôn sau cùng
            Dim defaultMainDesign = PilecapDesignData.CreateDefault("")
            ' Rows are grouped by GetDesignKey. Because OrderBy is stable, groups keep the order
            ' in which they first appear, and the undesigned group sorts last.
            Dim grouped = queueWithData.
                GroupBy(Function(x) If(x.Fd IsNot Nothing, GetDesignKey(x.Fd), "__DEFAULT__")).
                OrderBy(Function(g) If(g.Key = "__DEFAULT__", 1, 0)).
                Select(Function(g)
                           ' A group is named after its first row; e.g. designed rows with
                           ' quantities 3 and 2 and the same key give TotalQty 5.
                           Dim repName = g.First().Item.DisplayName
                           Dim qty = g.Sum(Function(x) x.Item.Quantity)
                           ' Undesigned rows are drawn with a default design, so they still appear
                           ' in the export.
                           Dim fd = If(g.Key <> "__DEFAULT__",
                                       g.First(Function(x) x.Fd IsNot Nothing).Fd,
                                       defaultMainDesign)
                           Return New With {.DisplayName = repName, .TotalQty = qty, .Fd = fd}
                       End Function).
                ToList()

            Me.Hide()

            Dim Pkd = molDRAW_ORG2.Get_Point2(vbLf & "Chọn điểm chèn chi tiết móng: ")
            Dim ListInforCK As New List(Of CauKienInfor)
            Dim pfdPath As String = molFunc2.Return_App_Path2 & "Data\pfd.arx"
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(pfdPath))

            If molSYS_VAR2.Data_Pilecap_Table Is Nothing Then
                Dim cmdInit As New myCommand2() : cmdInit.Data_Format()
            End If

            Dim acDoc1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using acDoc1.LockDocument

                For Each grp In grouped
                    Dim Fd = grp.Fd
                    ' Sinh file pfd.arx từ design data để Draw_Main đọc lại
                    Dim lines = ExportFoundationsModule.SerializeToLines(Fd, grp.DisplayName)
                    IO.File.WriteAllLines(pfdPath, lines)

                    Dim flagLoaded = False
                    molFile2.File_Open_Ex(pfdPath, flagLoaded)
                    ' As in the other export, a failed load skips drawing and leaves the insertion
                    ' point in place.
                    If flagLoaded = False Then Continue For

                    molSYS_VAR2.TuyenTinh = False

                    Dim Cauki2 = HelpPFD.Draw_Main(Pkd.X, Pkd.Y)

                    If Cauki2 IsNot Nothing AndAlso Cauki2.Steels.Any Then
                        Cauki2.TenCK = grp.DisplayName
                        Cauki2.SoluongCK = grp.TotalQty.ToString()
                        For Each S In Cauki2.Steels
                            S.SLA = (mdl_MatBangLuoi.ToDouble(S.SLA, 0) * grp.TotalQty).ToString()
                        Next
                        ListInforCK.Add(Cauki2)
                    End If

                    Dim Delta_X = 10000
                    ' The step uses the group's own Ly, e.g. Ly 1500 moves the next detail 11500
                    ' down.
                    Pkd = Pkd.Move(0, -(Fd.Ly + Delta_X), 0)
                Next

                If ListInforCK.Count > 0 Then TongHopBlockSteels.DrawTable(ListInforCK)
            End Using
        Catch ex As Exception
            MessageBox.Show("Lỗi xuất móng từ danh sách:" & vbLf & ex.Message, "Lỗi",
                            MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            Me.Show()
        End Try
    End Sub

    ' Tạo key duy nhất từ design data để gom nhóm móng trùng cấu trúc
    Private Shared Function GetDesignKey(fd As PilecapDesignData) As String
        ' Sorts piles by X then Y, so the same layout entered in a different order gives the same
        ' key, e.g. "0,0;600,0".
        Dim sep = ";"
        Dim piles = String.Join(sep,
            fd.Piles.OrderBy(Function(p) p.X).ThenBy(Function(p) p.Y).
            Select(Function(p) p.X.ToString() & "," & p.Y.ToString()))
        ' Every field is joined with "|", so two designs group together only when every listed
        ' dimension, pile value and reinforcement value matches.
        Return String.Join("|", fd.Lx, fd.Ly, fd.H, fd.PileShape, fd.PileSize, fd.SoCanh, piles,
                           fd.Fxb, fd.Axb, fd.Fyb, fd.Ayb, fd.Fxt, fd.Axt, fd.Fyt, fd.Ayt)
    End Function

    ''' <summary>
    ''' Only hides, so the queue and its edits stay in memory for the next time the window is shown.
    ''' </summary>
    Private Sub btnDong_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
    End Sub

    Protected Overrides Sub OnClosing(e As ComponentModel.CancelEventArgs)
        ' Closing is cancelled and turned into a hide, because a closed WPF window cannot be shown
        ' again and the owner form keeps this instance.
        e.Cancel = True
        Me.Hide()
    End Sub

    Public Function GetQueue() As List(Of PilecapQueueItem)
        ' Returns the live list, not a copy, so callers see later edits and any change they make
        ' shows in the grid after the next refresh.
        Return _queue
    End Function

End Class

End Namespace
