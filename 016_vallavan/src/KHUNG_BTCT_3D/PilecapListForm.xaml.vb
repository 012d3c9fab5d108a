' Keeps a per-column list of foundation entries for a WPF window and works with the
' KHUNG_BTCT_3D_WPF form passed to the constructor, which reports, highlights, opens and applies
' foundation designs. LoadAllColumns rebuilds the list from a set of keys, and grid selection then
' sets _currentColKey. The name and quantity edits, the design copy and the deletion all act on
' the row that _currentColKey names. Two export paths write lines to one file, open it, draw each
' entry through HelpPFD.Draw_Main at a base point that steps down the drawing, and finish with one
' summary table. Closing the window only hides it, so the instance and its list survive between
' showings.
Imports System.Windows
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D

    Public Class PilecapListForm
        Inherits Window

        ''' <summary>
        ''' Rows in grid order. GetQueue hands out this same list, and every change reaches the grid
        ''' only through RefreshQueueGrid.
        ''' </summary>
        Private _queue As New List(Of PilecapQueueItem)()
        ''' <summary>
        ''' Key of the row whose values fill the name and quantity boxes. An empty value means no
        ''' current row, and the edit, apply and delete handlers check it before acting.
        ''' </summary>
        Private _currentColKey As String = ""
        Private _khungForm As KHUNG_BTCT_3D_WPF

        Public Sub New(khungForm As KHUNG_BTCT_3D_WPF)
            InitializeComponent()
            _khungForm = khungForm
        End Sub

        ''' <summary>
        ''' Rebuilds the list rather than merging into it. Keys missing from allKeys are dropped,
        ''' and keys already listed keep their name, quantity and design flag. Selection goes to
        ''' preSelectColKey, else to the current key, else to the first row.
        ''' </summary>
        Public Sub LoadAllColumns(allKeys As List(Of KeyValuePair(Of String, String)), Optional preSelectColKey As String = "")
            ' Takes a snapshot of the old rows before the clear. If two old rows share a ColKey,
            ' the later row's values win in these dictionaries.
            Dim existingNames = New Dictionary(Of String, String)()
            Dim existingQty = New Dictionary(Of String, Integer)()
            Dim existingHasDesign = New Dictionary(Of String, Boolean)()
            For Each item In _queue
                existingNames(item.ColKey) = item.DisplayName
                existingQty(item.ColKey) = item.Quantity
                existingHasDesign(item.ColKey) = item.HasDesign
            Next

            _queue.Clear()
            Dim oblSeq = 0
            For Each kvp In allKeys
                Dim ck = kvp.Key
                ' Counts every OBL: key in order, including keys that keep a stored name, so a
                ' generated number is the key's position among OBL keys. For keys A-1, OBL:x,
                ' OBL:y, the second OBL key gets MC-02.
                If ck.StartsWith("OBL:") Then
                    oblSeq += 1
                End If

                Dim mongName As String = Nothing
                ' A stored name that is empty is treated as missing and generated again.
                If Not (existingNames.TryGetValue(ck, mongName) AndAlso Not String.IsNullOrEmpty(mongName)) Then
                    mongName = GenerateMongName(ck, oblSeq)
                End If

                Dim qty As Integer
                If Not existingQty.TryGetValue(ck, qty) Then
                    ' Keys new to the list start at quantity 1.
                    qty = 1
                End If

                Dim hasDesign As Boolean
                If Not existingHasDesign.TryGetValue(ck, hasDesign) Then
                    ' The owner form is asked only for keys new to the list. Existing rows keep
                    ' their flag until RefreshDesignStatus or an apply updates it.
                    hasDesign = _khungForm.HasFoundationDesign(ck)
                End If

                _queue.Add(New PilecapQueueItem With {
                    .ColKey = ck,
                    .DisplayName = mongName,
                    .Quantity = qty,
                    .HasDesign = hasDesign
                })
            Next

            RefreshQueueGrid()

            Dim sel As String = If(String.IsNullOrEmpty(preSelectColKey), _currentColKey, preSelectColKey)
            Dim idx As Integer = _queue.FindIndex(Function(q) q.ColKey = sel)
            If idx >= 0 Then
                ' After the rebind, setting SelectedIndex raises SelectionChanged, which fills the
                ' boxes and highlights the foundation.
                dgQueue.SelectedIndex = idx
            ElseIf _queue.Count > 0 Then
                dgQueue.SelectedIndex = 0
            End If
        End Sub

        ''' <summary>
        ''' Does nothing for a key that is not in the list. Otherwise it re-reads the flag from the
        ''' owner form and rebinds the grid.
        ''' </summary>
        Public Sub RefreshDesignStatus(colKey As String)
            Dim item As PilecapQueueItem = _queue.FirstOrDefault(Function(q) q.ColKey = colKey)
            If item IsNot Nothing Then
                item.HasDesign = _khungForm.HasFoundationDesign(colKey)
                RefreshQueueGrid()
            End If
        End Sub

        ''' <summary>
        ''' OBL: keys get a two-digit sequence: oblSeq 3 gives MC-03 and 12 gives MC-12. Other keys
        ''' lose their hyphens, so C-12 becomes MC-C12. With the default oblSeq of 0, an OBL key
        ''' gives MC-00.
        ''' </summary>
        Private Shared Function GenerateMongName(colKey As String, Optional oblSeq As Integer = 0) As String
            If colKey.StartsWith("OBL:") Then
                Return "MC-" & oblSeq.ToString("00")
            Else
                Return "MC-" & colKey.Replace("-", "")
            End If
        End Function

        ''' <summary>
        ''' Setting Nothing first makes the grid re-read the list, because List(Of T) raises no
        ''' change events. The rebind can drop the selection, which is why the callers restore
        ''' SelectedIndex afterwards.
        ''' </summary>
        Private Sub RefreshQueueGrid()
            dgQueue.ItemsSource = Nothing
            dgQueue.ItemsSource = _queue
        End Sub

        Private Sub LoadCurrentItem(item As PilecapQueueItem)
            ' Marks this row as current for the LostFocus handlers and the apply button.
            _currentColKey = item.ColKey
            txtMongKey.Text = item.DisplayName
            txtQuantity.Text = item.Quantity.ToString()
        End Sub

        Private Sub dgQueue_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
            Dim item = TryCast(dgQueue.SelectedItem, PilecapQueueItem)
            ' SelectedItem is Nothing while the selection is cleared, for example during a rebind.
            ' _currentColKey then stays unchanged.
            If item Is Nothing Then Return

            LoadCurrentItem(item)
            _khungForm.HighlightFoundation(item.ColKey)

            ' Only a row that has a design can be a copy source. For other rows the button is
            ' disabled and the source box shows a placeholder text instead of the name.
            Dim canApply = item.HasDesign
            btnApplyDesign.IsEnabled = canApply
            txtSourceName.Text = If(canApply, item.DisplayName, "(chưa thiết kế)")
            txtSourceName.Foreground = New Media.SolidColorBrush(
                If(canApply,
                   Media.Color.FromRgb(&HF0, &HA5, &H0),
                   Media.Color.FromRgb(&H8A, &H9B, &HB0)))
        End Sub

        ''' <summary>
        ''' Commits the name box to the current row when it loses focus. An empty or blank entry
        ''' falls back to the generated name.
        ''' </summary>
        Private Sub txtMongKey_LostFocus(sender As Object, e As RoutedEventArgs)
            If String.IsNullOrEmpty(_currentColKey) Then Return
            Dim item As PilecapQueueItem = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
            If item Is Nothing Then Return

            Dim newName As String = txtMongKey.Text.Trim()
            ' An OBL foundation gets its position among the OBL rows, as LoadAllColumns numbers it.
            If String.IsNullOrEmpty(newName) Then newName = GenerateMongName(_currentColKey, _queue.Take(_queue.IndexOf(item) + 1).Count(Function(q) q.ColKey.StartsWith("OBL:")))
            item.DisplayName = newName
            RefreshQueueGrid()

            ' Restores the selection that the rebind dropped.
            Dim idx As Integer = _queue.FindIndex(Function(q) q.ColKey = _currentColKey)
            If idx >= 0 Then dgQueue.SelectedIndex = idx
        End Sub

        ''' <summary>
        ''' Commits the quantity box. Text that does not parse, zero or a negative number all become
        ''' 1, so "abc" or "-2" give 1. The box is rewritten with the value actually stored.
        ''' </summary>
        Private Sub txtQuantity_LostFocus(sender As Object, e As RoutedEventArgs)
            If String.IsNullOrEmpty(_currentColKey) Then Return
            Dim item As PilecapQueueItem = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
            If item Is Nothing Then Return

            Dim qty As Integer = 1
            If Not Integer.TryParse(txtQuantity.Text, qty) OrElse qty < 1 Then qty = 1
            item.Quantity = qty
            txtQuantity.Text = qty.ToString()
            RefreshQueueGrid()

            Dim idx As Integer = _queue.FindIndex(Function(q) q.ColKey = _currentColKey)
            If idx >= 0 Then dgQueue.SelectedIndex = idx
        End Sub

        ''' <summary>
        ''' Row button handler. The button's Tag must hold the row's PilecapQueueItem, or nothing
        ''' happens. The owner form's detail form opens with the row's key and display name.
        ''' </summary>
        Private Sub btnThietKe_Click(sender As Object, e As RoutedEventArgs)
            Dim btn = CType(sender, Button)
            Dim item = TryCast(btn.Tag, PilecapQueueItem)
            If item Is Nothing Then Return
            ' The row button also selects its row, so the name and quantity boxes show the
            ' values of the row whose key is current.
            dgQueue.SelectedItem = item
            _currentColKey = item.ColKey
            _khungForm.OpenPilecapDetailForm(item.ColKey, item.DisplayName)
        End Sub

        Private Sub btnApplyDesign_Click(sender As Object, e As RoutedEventArgs)
            ' Needs a current row that has a design. Every other row is a possible target,
            ' including rows that already have a design.
            If String.IsNullOrEmpty(_currentColKey) Then Return
            Dim sourceItem = _queue.FirstOrDefault(Function(q) q.ColKey = _currentColKey)
            If sourceItem Is Nothing OrElse Not sourceItem.HasDesign Then Return

            Dim targets = _queue.Where(Function(q) q.ColKey <> _currentColKey).ToList()
            If targets.Count = 0 Then
                MessageBox.Show("Không có móng nào khác để áp dụng.", "Thông báo",
                                MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If

            Dim selectedColKeys = ShowApplyDialog(sourceItem.DisplayName, targets)
            If selectedColKeys Is Nothing OrElse selectedColKeys.Count = 0 Then Return

            ' The owner form performs the copy. The local flags are then set to True directly,
            ' without asking the owner form again.
            _khungForm.ApplyFoundationDesign(_currentColKey, selectedColKeys)

            For Each ck In selectedColKeys
                Dim item = _queue.FirstOrDefault(Function(q) q.ColKey = ck)
                If item IsNot Nothing Then item.HasDesign = True
            Next

            RefreshQueueGrid()
            Dim idx As Integer = _queue.FindIndex(Function(q) q.ColKey = _currentColKey)
            If idx >= 0 Then dgQueue.SelectedIndex = idx

            MessageBox.Show($"Đã áp dụng thiết kế {sourceItem.DisplayName} cho {selectedColKeys.Count} móng.",
                            "Hoàn tất", MessageBoxButton.OK, MessageBoxImage.Information)
        End Sub

        ''' <summary>
        ''' Builds and shows a modal picker for the targets. It returns Nothing when cancelled or
        ''' closed from the title bar; otherwise it returns the chosen ColKeys, of which there is at
        ''' least one.
        ''' </summary>
        Private Function ShowApplyDialog(sourceName As String, targets As List(Of PilecapQueueItem)) As List(Of String)
            Dim dlg = New Window With {
                .Title = "Áp dụng thiết kế",
                .Width = 380,
                .SizeToContent = SizeToContent.Height,
                .WindowStartupLocation = WindowStartupLocation.CenterOwner,
                .Owner = Me,
                .Background = New Media.SolidColorBrush(Media.Color.FromRgb(&H2E, &H34, &H40)),
                .ResizeMode = ResizeMode.NoResize
            }

            Dim sp = New StackPanel() With {.Margin = New Thickness(14)}

            Dim lbl = New TextBlock() With {
                .Text = $"Áp dụng thiết kế  {sourceName}  cho:",
                .Foreground = New Media.SolidColorBrush(Media.Color.FromRgb(&HB5, &HCF, &HFF)),
                .FontSize = 13,
                .FontWeight = FontWeights.Bold,
                .Margin = New Thickness(0, 0, 0, 8)
            }
            sp.Children.Add(lbl)

            Dim checkListPanel = New StackPanel()
            Dim scrollView = New ScrollViewer() With {
                .MaxHeight = 320,
                .VerticalScrollBarVisibility = ScrollBarVisibility.Auto,
                .Margin = New Thickness(0, 0, 0, 10)
            }
            scrollView.Content = checkListPanel

            Dim chkAll = New CheckBox With {
                .Content = "Chọn tất cả",
                .Foreground = New Media.SolidColorBrush(Media.Color.FromRgb(&HC0, &HC8, &HD8)),
                .FontWeight = FontWeights.Bold,
                .Margin = New Thickness(0, 0, 0, 6),
                .IsChecked = False
            }
            checkListPanel.Children.Add(chkAll)

            Dim check = New Border With {
                .Height = 1,
                .Background = New Media.SolidColorBrush(Media.Color.FromRgb(&H4A, &H55, &H68)),
                .Margin = New Thickness(0, 0, 0, 6)
            }
            checkListPanel.Children.Add(check)

            Dim itemChecks As New List(Of CheckBox)()
            For Each t In targets
                ' Each box carries its target's ColKey in Tag, and a check mark after the name
                ' flags targets that already have a design.
                Dim cb = New CheckBox With {
                    .Content = t.DisplayName & If(t.HasDesign, "  ✓", ""),
                    .Tag = t.ColKey,
                    .Foreground = New Media.SolidColorBrush(Media.Color.FromRgb(&HC0, &HC8, &HD8)),
                    .Margin = New Thickness(4, 2, 0, 2),
                    .IsChecked = False
                }
                checkListPanel.Children.Add(cb)
                itemChecks.Add(cb)
            Next

            ' The select-all box drives every item box. Changing an item box by hand does not
            ' update the select-all box.
            AddHandler chkAll.Checked, Sub(s, ev)
                                           For Each c In itemChecks
                                               c.IsChecked = True
                                           Next
                                       End Sub
            AddHandler chkAll.Unchecked, Sub(s, ev)
                                             For Each c In itemChecks
                                                 c.IsChecked = False
                                             Next
                                         End Sub

            sp.Children.Add(scrollView)

            Dim btnPanel = New StackPanel() With {
                .Orientation = Orientation.Horizontal,
                .HorizontalAlignment = HorizontalAlignment.Right
            }
            Dim btnApply = New Button With {
                .Content = "Áp dụng",
                .Background = New Media.SolidColorBrush(Media.Color.FromRgb(&H1E, &H6B, &H3A)),
                .Foreground = Media.Brushes.White,
                .BorderThickness = New Thickness(0),
                .Padding = New Thickness(14, 6, 14, 6),
                .Margin = New Thickness(0, 0, 6, 0),
                .Cursor = Input.Cursors.Hand
            }
            Dim btnCancel = New Button With {
                .Content = "Hủy",
                .Background = New Media.SolidColorBrush(Media.Color.FromRgb(&H3A, &H4A, &H5A)),
                .Foreground = New Media.SolidColorBrush(Media.Color.FromRgb(&HC0, &HC8, &HD8)),
                .BorderThickness = New Thickness(0),
                .Padding = New Thickness(14, 6, 14, 6),
                .Cursor = Input.Cursors.Hand
            }
            btnPanel.Children.Add(btnApply)
            btnPanel.Children.Add(btnCancel)
            sp.Children.Add(btnPanel)
            dlg.Content = sp

            ' The Apply lambda fills this variable. It stays Nothing unless Apply closes the
            ' dialog with at least one box checked.
            Dim result As List(Of String) = Nothing
            AddHandler btnApply.Click, Sub(s, ev)
                                           ' The comparison to True on the nullable IsChecked
                                           ' leaves out boxes that are unchecked or indeterminate.
                                           Dim selected = itemChecks.Where(Function(c) c.IsChecked = True).Select(Function(c) CStr(c.Tag)).ToList()
                                           ' With nothing checked, Apply shows a warning and keeps
                                           ' the dialog open.
                                           If selected.Count = 0 Then
                                               MessageBox.Show("Vui lòng chọn ít nhất một móng.", "Thông báo",
                                                               MessageBoxButton.OK, MessageBoxImage.Warning)
                                               Return
                                           End If
                                           result = selected
                                           dlg.Close()
                                       End Sub
            AddHandler btnCancel.Click, Sub(s, ev) dlg.Close()
            ' ShowDialog blocks until dlg closes, so result is final when it is returned.
            dlg.ShowDialog()
            Return result
        End Function

        ''' <summary>
        ''' Removes the row after a Yes confirmation. If the removed row was current, the key is
        ''' cleared so the edit handlers stop acting on it.
        ''' </summary>
        Private Sub btnXoaQueue_Click(sender As Object, e As RoutedEventArgs)
            Dim btn = CType(sender, Button)
            Dim item = TryCast(btn.Tag, PilecapQueueItem)
            If item Is Nothing Then Return
            Dim confirm = MessageBox.Show($"Xóa móng ""{item.DisplayName}"" khỏi danh sách?",
                                          "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question)
            If confirm <> MessageBoxResult.Yes Then Return
            _queue.Remove(item)
            If _currentColKey = item.ColKey Then _currentColKey = ""
            RefreshQueueGrid()
        End Sub

        ''' <summary>
        ''' Export from the drawing: Ve3DMongCocExts.TongHopMongCoc collects the foundation types,
        ''' and each type with data is drawn in turn below the base point.
        ''' </summary>
        Private Sub btnXuatChiTietTuBanVe_Click(sender As Object, e As RoutedEventArgs)
            Try
                Dim listMongCoc = Ve3DMongCocExts.TongHopMongCoc()
                If listMongCoc.Count = 0 Then
                    MessageBox.Show("Không tìm thấy móng nào trên bản vẽ." & vbLf &
                                    "(Cần có polyline viền đài với XData MONGCOC_VALLAVAN.TH)",
                                    "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                    Return
                End If

                ' Only entries with more than three lines in Datas count as having design data. If
                ' no entry has such data, the export stops with a warning.
                Dim hasData = listMongCoc.Any(Function(m) m.Datas.Count > 3)
                If Not hasData Then
                    MessageBox.Show("Tìm thấy " & listMongCoc.Count & " loại móng nhưng không có dữ liệu thiết kế." & vbLf &
                                    "Vui lòng vẽ lại mặt bằng móng sau khi đã thiết kế xong để lưu XData đầy đủ.",
                                    "Thông báo", MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return
                End If

                ' The window is hidden before the point is taken. The Finally block shows it again
                ' on both success and error.
                Me.Hide()
                Dim ptBaseImport = molDRAW_ORG2.Get_Point2(vbLf & "Chọn điểm chèn chi tiết móng: ")

                Dim listBlockInfor As New List(Of Mat_Bang_Dam.CauKienInfor)()

                Dim path_PFD = molFunc2.Return_App_Path2() & "Data\pfd.arx"
                ' Creates the Data folder if it is absent. The call does nothing when the folder
                ' already exists.
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path_PFD))

                ' Data_Format runs only while the pilecap table is still Nothing, and later lines
                ' read from that table.
                If molSYS_VAR2.Data_Pilecap_Table Is Nothing Then
                    Dim MyCommand As New myCommand2
                    MyCommand.Data_Format()
                End If

                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document =
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

                ' Drawing from this window's handlers needs the active document locked. The lock
                ' is released when the Using block ends.
                Using doc.LockDocument()

                    For Each mongCoc In listMongCoc
                        If mongCoc.Datas.Count > 3 Then
                            ' Every entry overwrites the same file before File_Open_Ex loads it. A
                            ' failed open skips the entry, including the base point move at the
                            ' end of the loop, so the next entry is drawn at the same point.
                            System.IO.File.WriteAllLines(path_PFD, mongCoc.Datas)
                            Dim isOK As Boolean = False
                            molFile2.File_Open_Ex(path_PFD, isOK)
                            If Not isOK Then Continue For

                            molSYS_VAR2.TuyenTinh = False

                            Dim data = HelpPFD.Draw_Main(ptBaseImport.X, ptBaseImport.Y)
                            If data IsNot Nothing AndAlso data.Steels.Any() Then
                                ' The name comes from the "label" column of the table's first row
                                ' when the table has rows; otherwise it is mongCoc.Name.
                                data.TenCK =
                                    If(molSYS_VAR2.Data_Pilecap_Table.Rows.Count > 0,
                                       CStr(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("label")), mongCoc.Name)
                                Dim soluongPilecap = mongCoc.Count
                                data.SoluongCK = soluongPilecap.ToString
                                For Each steel In data.Steels
                                    ' Scales each steel quantity by the number of foundations of
                                    ' this type: an SLA of 12 with a Count of 4 becomes 48.
                                    steel.SLA = (mdl_MatBangLuoi.ToDouble(steel.SLA, 0) * soluongPilecap).ToString
                                Next
                                listBlockInfor.Add(data)
                            End If

                            ' The next point moves down by ly plus 10000, so ly 2000 gives a 12000
                            ' step. The move happens even when Draw_Main returned no steels.
                            Dim xGap As Double = 10000
                            Dim yGap As Double =
                                If(molSYS_VAR2.Data_Pilecap_Table.Rows.Count > 0,
                                   CDbl(molSYS_VAR2.Data_Pilecap_Table.Rows(0)("ly")), 2000)
                            ptBaseImport = Mat_Bang_Dam.Point3dExtensions.Move(ptBaseImport, 0, -(yGap + xGap), 0)
                        End If
                    Next

                    If listBlockInfor.Count > 0 Then
                        ' One table is drawn for all collected entries, and only when at least one
                        ' entry produced steels.
                        Mat_Bang_Dam.TongHopBlockSteels.DrawTable(listBlockInfor)
                    End If

                End Using

            Catch ex As Exception
                MessageBox.Show("Lỗi xuất chi tiết từ bản vẽ:" & vbLf & ex.Message,
                                "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
            Finally
                Me.Show()
            End Try
        End Sub

        ''' <summary>
        ''' Export foundation designs from this form's queue (not from the drawing).
        ''' </summary>
        Private Sub btnXuatTuDanhSach_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' A design is fetched only for rows flagged HasDesign. Every other row carries
                ' Nothing in Fd.
                Dim queueData = _queue.Select(Function(q) New With {
                    .Item = q, .Fd = If(q.HasDesign, _khungForm.GetFoundationDesign(q.ColKey), Nothing)
                }).ToList()

                If Not queueData.Any(Function(x) x.Fd IsNot Nothing) Then
                    MessageBox.Show("Chưa có móng nào được thiết kế trong danh sách." & vbLf &
                                    "Nhấn nút '✏ Sửa' để mở form thiết kế móng trước.",
                                    "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                    Return
                End If

                ' Group by design parameters and count the foundations of each group
                Dim defaultFd = PilecapDesignData.CreateDefault("")
                ' Rows with equal design keys share one group. All rows without a design share the
                ' __DEFAULT__ group, which is sorted last and drawn with the default design from
                ' CreateDefault. Each group takes the display name of its first row.
                Dim groups = queueData.GroupBy(
                    Function(x) If(x.Fd IsNot Nothing, GetDesignKey(x.Fd), "__DEFAULT__")
                ).OrderBy(
                    Function(g) If(g.Key = "__DEFAULT__", 1, 0)
                ).Select(Function(g)
                             Dim name As String = g.First().Item.DisplayName
                             ' The quantity is the sum of the items' quantities in the group. For
                             ' example, three items with the same design and quantity 1 give 3.
                             Dim qty As Integer = g.Sum(Function(x) x.Item.Quantity)
                             ' In a non-default group every row has an Fd, so the first one with
                             ' Fd set is that group's design.
                             Dim fd As PilecapDesignData = If(g.Key = "__DEFAULT__",
                                 defaultFd,
                                 g.First(Function(x) x.Fd IsNot Nothing).Fd)
                             Return New With {.DisplayName = name, .TotalQty = qty, .Fd = fd}
                         End Function).ToList()

                Me.Hide()

                Dim ptBaseImport = molDRAW_ORG2.Get_Point2(vbLf & "Chọn điểm chèn chi tiết móng: ")
                Dim listBlockInfor As New List(Of Mat_Bang_Dam.CauKienInfor)()

                Dim path_PFD = molFunc2.Return_App_Path2() & "Data\pfd.arx"
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path_PFD))

                If molSYS_VAR2.Data_Pilecap_Table Is Nothing Then
                    Dim MyCommand As New myCommand2
                    MyCommand.Data_Format()
                End If

                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document =
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

                Using doc.LockDocument()
                    For Each g In groups
                        Dim fd = g.Fd
                        ' The group's design and name become the lines that are written to the
                        ' shared file, as in the drawing export.
                        Dim data = ExportFoundationsModule.SerializeToLines(fd, g.DisplayName)

                        System.IO.File.WriteAllLines(path_PFD, data)
                        Dim isOK As Boolean = False
                        molFile2.File_Open_Ex(path_PFD, isOK)
                        ' A failed open skips the group and the base point move, so the next group
                        ' is drawn at the same point.
                        If Not isOK Then Continue For

                        molSYS_VAR2.TuyenTinh = False

                        Dim result = HelpPFD.Draw_Main(ptBaseImport.X, ptBaseImport.Y)
                        If result IsNot Nothing AndAlso result.Steels.Any() Then
                            result.TenCK = g.DisplayName
                            result.SoluongCK = g.TotalQty.ToString()
                            ' Scale by the number of foundations in the group
                            For Each steel In result.Steels
                                steel.SLA = (mdl_MatBangLuoi.ToDouble(steel.SLA, 0) * g.TotalQty).ToString()
                            Next
                            listBlockInfor.Add(result)
                        End If

                        Dim yGap As Double = 10000
                        ' Steps down by the design's own Ly plus 10000, so Ly 1500 moves the point
                        ' by 11500.
                        ptBaseImport = Mat_Bang_Dam.Point3dExtensions.Move(ptBaseImport, 0, -(fd.Ly + yGap), 0)
                    Next

                    If listBlockInfor.Count > 0 Then
                        Mat_Bang_Dam.TongHopBlockSteels.DrawTable(listBlockInfor)
                    End If
                End Using

            Catch ex As Exception
                MessageBox.Show("Lỗi xuất móng từ danh sách:" & vbLf & ex.Message,
                                "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
            Finally
                Me.Show()
            End Try
        End Sub

        ''' <summary>
        ''' Builds a text key from the dimensions, pile shape and size, SoCanh, the pile positions
        ''' and the bar fields. Piles are sorted by X, then by Y, so designs listing the same piles
        ''' in a different order get the same key: (500,0),(0,0) becomes "0,0;500,0". Numbers are
        ''' formatted with ToString in the current culture.
        ''' </summary>
        Private Shared Function GetDesignKey(fd As PilecapDesignData) As String
            Dim sep = ";"
            Dim pileStr = String.Join(sep, fd.Piles.OrderBy(Function(p) p.X).ThenBy(Function(p) p.Y).[Select](Function(p) p.X.ToString() & "," & p.Y.ToString()))

            Return String.Join("|",
                fd.Lx, fd.Ly, fd.H,
                fd.PileShape, fd.PileSize, fd.SoCanh,
                pileStr,
                fd.Fxb, fd.Axb,
                fd.Fyb, fd.Ayb,
                fd.Fxt, fd.Axt,
                fd.Fyt, fd.Ayt)
        End Function

        ''' <summary>
        ''' Hides the window without closing it, so the list stays for the next showing.
        ''' </summary>
        Private Sub btnDong_Click(sender As Object, e As RoutedEventArgs)
            Me.Hide()
        End Sub

        Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
            ' Cancelling the close keeps the window object and _queue alive, so the window can be
            ' shown again.
            e.Cancel = True
            Me.Hide()
        End Sub

        ''' <summary>
        ''' Returns the live list, not a copy, so changes a caller makes reach this form, but the
        ''' grid shows them only after its next rebind.
        ''' </summary>
        Public Function GetQueue() As List(Of PilecapQueueItem)
            Return _queue
        End Function

    End Class

End Namespace
