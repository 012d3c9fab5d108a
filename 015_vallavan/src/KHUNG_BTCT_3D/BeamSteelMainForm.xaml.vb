' Manages reinforcement design and drawing for concrete beams. It groups the 3D frame's members
' into beams per story, lists the stories in dgStories and the selected story's beams in dgBeams,
' and keeps one design record per beam in the shared _steelBeams dictionary, keyed by BeamKey.
' Initialize must run before the window loads, because Window_Loaded calls RefreshAll, which reads
' _members and _grid to build _allGroups and the story rows. The design, hide, restore and copy
' buttons change records or their IsExcluded flags, then rebuild the grids and save the project
' through the owner window. Drawing sets module-level scale globals, takes a base point in
' AutoCAD, stacks each designed beam downward, and then adds a summary table.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Linq
Imports Newtonsoft.Json
Imports vallavan.KHUNG_BTCT_3D

Namespace KHUNG_BTCT_3D

  ''' <summary>
  ''' Main form quản lý thiết kế + vẽ Thép Dầm BTCT.
  ''' </summary>
  Partial Class BeamSteelMainForm
    Inherits Window

    ' ── Context ────────────────────────────────────────────────────
    Private _grid            As GridSystem
    Private _members         As MemberCollection
    ''' <summary>
    ''' Shared with the caller and changed in place: entries are added, replaced, cloned or flagged
    ''' IsExcluded here, so the owner sees every change without any value being returned.
    ''' </summary>
    Private _steelBeams      As Dictionary(Of String, BeamDesignData)
    Private _config          As BeamDrawConfig
    Private _ownerWindow     As Window
    ''' <summary>
    ''' Rebuilt by RefreshAll from the model. Each group's BeamKey is the key used in _steelBeams,
    ''' and its StoryId is either a Z axis Id or the literal "Mái".
    ''' </summary>
    Private _allGroups       As List(Of BeamGroupInfo)
    ''' <summary>
    ''' Backing lists for the two grids. They are cleared and refilled rather than replaced, so each
    ''' grid's ItemsSource is set to Nothing before being reassigned, which forces the grid to show
    ''' the new contents.
    ''' </summary>
    Private _storyRows As New List(Of StoryBeamRowVM)
    Private _beamRows  As New List(Of BeamRowVM)
    ''' <summary>
    ''' Set only around the programmatic story selection in SelectBeam, so
    ''' dgStories_SelectionChanged does not reload the beams or highlight the 3D view on its own.
    ''' </summary>
    Private _suppressEvents   As Boolean = False

    ''' <summary>Tham chiếu để điều khiển 3D + lưu project.</summary>
    Private _khungWpf        As KHUNG_BTCT_3D_WPF = Nothing

    ' ── Clone helper ───────────────────────────────────────────────
    Private Function CloneBeamData(src As BeamDesignData) As BeamDesignData
      ' Makes a deep copy by a JSON round trip, so the copy shares no nested objects with the
      ' source; only what Json.NET serializes is carried over.
      Return JsonConvert.DeserializeObject(Of BeamDesignData)(JsonConvert.SerializeObject(src))
    End Function

    ''' <summary>Dialog pick 1 item từ danh sách. Trả về Key hoặc Nothing nếu cancel.</summary>
    Private Function ShowPickDialog(title As String, prompt As String, items As List(Of PickItem)) As String
      ' An empty list returns Nothing at once, the same value callers treat as a cancel.
      If items.Count = 0 Then Return Nothing

      ' The dialog is built entirely in code, so its brushes and styles are created here on every
      ' call.
      Dim bgDark = New SolidColorBrush(Color.FromRgb(&H1E, &H23, &H30))
      Dim bgItem = New SolidColorBrush(Color.FromRgb(&H2D, &H36, &H50))
      Dim bgSel = New SolidColorBrush(Color.FromRgb(&H1A, &H56, &HA0))
      Dim bgHover = New SolidColorBrush(Color.FromRgb(&H35, &H40, &H60))
      Dim bdrBrush = New SolidColorBrush(Color.FromRgb(&H4A, &H55, &H68))

      ' Selected items use bgSel and hovered items use bgHover. The hover trigger is added after
      ' the selection trigger, so when both apply the hover background wins.
      Dim itemStyle As New Style(GetType(ListBoxItem))
      itemStyle.Setters.Add(New Setter(Control.ForegroundProperty, System.Windows.Media.Brushes.White))
      itemStyle.Setters.Add(New Setter(Control.BackgroundProperty, bgItem))
      itemStyle.Setters.Add(New Setter(Control.PaddingProperty, New Thickness(8, 4, 8, 4)))
      Dim selTrig As New Trigger()
      selTrig.Property = ListBoxItem.IsSelectedProperty
      selTrig.Value = True
      selTrig.Setters.Add(New Setter(Control.BackgroundProperty, bgSel))
      selTrig.Setters.Add(New Setter(Control.ForegroundProperty, System.Windows.Media.Brushes.White))
      itemStyle.Triggers.Add(selTrig)
      Dim hovTrig As New Trigger()
      hovTrig.Property = UIElement.IsMouseOverProperty
      hovTrig.Value = True
      hovTrig.Setters.Add(New Setter(Control.BackgroundProperty, bgHover))
      itemStyle.Triggers.Add(hovTrig)

      ' SelectedIndex 0 preselects the first item, so Enter (OK is IsDefault) returns it without a
      ' click. MaxHeight 200 makes long lists scroll.
      Dim lb As New ListBox With {
        .Background = bgItem,
        .Foreground = System.Windows.Media.Brushes.White,
        .BorderBrush = bdrBrush,
        .BorderThickness = New Thickness(1),
        .Margin = New Thickness(0, 0, 0, 10),
        .MaxHeight = 200,
        .ItemsSource = items,
        .SelectedIndex = 0,
        .ItemContainerStyle = itemStyle
      }

      Dim sp As New StackPanel With {.Margin = New Thickness(12)}
      sp.Children.Add(New TextBlock With {
        .Text = prompt, .Foreground = System.Windows.Media.Brushes.White,
        .Margin = New Thickness(0, 0, 0, 6), .TextWrapping = TextWrapping.Wrap})
      sp.Children.Add(lb)
      Dim btnOK As New Button With {
        .Content = "OK", .IsDefault = True, .HorizontalAlignment = System.Windows.HorizontalAlignment.Right,
        .Padding = New Thickness(24, 5, 24, 5),
        .Background = bgItem, .Foreground = System.Windows.Media.Brushes.White, .BorderBrush = bdrBrush}
      sp.Children.Add(btnOK)

      ' Owner = Me centers the dialog over this form and keeps it modal to it; the height follows
      ' the content.
      Dim win As New Window With {
        .Title = title, .Width = 300, .SizeToContent = SizeToContent.Height,
        .WindowStartupLocation = WindowStartupLocation.CenterOwner,
        .Owner = Me, .ResizeMode = ResizeMode.NoResize, .Background = bgDark
      }
      ' Stays Nothing if the dialog is closed from its title bar, so closing counts as a cancel.
      Dim result As String = Nothing
      ' OK and double-click share the same logic: read the selected PickItem's Key, then set
      ' DialogResult, which closes the modal window and lets ShowDialog return.
      AddHandler btnOK.Click, Sub()
                                result = If(TypeOf lb.SelectedItem Is PickItem, TryCast(lb.SelectedItem, PickItem).Key, Nothing)
                                win.DialogResult = True
                              End Sub
      AddHandler lb.MouseDoubleClick, Sub()
                                        result = If(TypeOf lb.SelectedItem Is PickItem, TryCast(lb.SelectedItem, PickItem).Key, Nothing)
                                        win.DialogResult = True
                                      End Sub
      win.Content = sp
      win.ShowDialog()
      Return result
    End Function

    ''' <summary>Item cho dialog pick — toString = display name.</summary>
    Private Class PickItem
      Public Property Key As String
      Public Property Display As String
      Public Overrides Function ToString() As String
        Return Display
      End Function
    End Class

    ' ════════════════════════════════════════════════════════════════
    '  KHỞI TẠO
    ' ════════════════════════════════════════════════════════════════

    Public Sub Initialize(grid As GridSystem, members As MemberCollection,
                          steelBeams As Dictionary(Of String, BeamDesignData),
                          config As BeamDrawConfig, ownerWindow As Window)
      ' Stores references, not copies. _khungWpf is set only when the owner is a
      ' KHUNG_BTCT_3D_WPF; otherwise every 3D highlight and project save below is skipped by its
      ' Nothing check.
      _grid = grid : _members = members : _steelBeams = steelBeams
      _config = config : _ownerWindow = ownerWindow
      _khungWpf = TryCast(ownerWindow, KHUNG_BTCT_3D_WPF)
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
      ' Fills the grids the first time the form is shown, using the references given to
      ' Initialize.
      RefreshAll()
    End Sub

    ''' <summary>Chọn 1 dầm: sync dgStories → tầng → dgBeams → chọn dầm trong bảng.</summary>
    Public Sub SelectBeam(beamKey As String)
      ' Relies on _allGroups from RefreshAll. An unknown key leaves the current selection
      ' unchanged.
      Dim grp = _allGroups.FirstOrDefault(Function(g) g.BeamKey = beamKey)
      If grp Is Nothing Then Exit Sub

      ' 1. Chọn tầng trong dgStories (bảng trái)
      Dim storyRow = _storyRows.FirstOrDefault(Function(r) r.StoryId = grp.StoryId)
      If storyRow IsNot Nothing Then
        ' Suppression stops the story handler from firing here; the beams are loaded explicitly on
        ' the next lines instead.
        _suppressEvents = True
        dgStories.SelectedItem = storyRow
        _suppressEvents = False
        ' Must run before the beam lookup below, because _beamRows holds only the rows of the
        ' story currently loaded.
        LoadBeamsForStory(grp.StoryId)
      End If

      ' 2. Chọn dầm trong dgBeams (bảng phải)
      Dim beamRow = _beamRows.FirstOrDefault(Function(r) r.BeamKey = beamKey)
      If beamRow IsNot Nothing Then
        ' An excluded beam has no row, so in that case only its story ends up selected.
        dgBeams.SelectedItem = beamRow
        dgBeams.ScrollIntoView(beamRow)
      End If

      ' Brings this form to the front, for example when the call comes from the 3D window.
      Activate()
    End Sub

    Private Sub RefreshAll()
      ' Full rebuild: regroups the members, then rebuilds the story rows. Setting SelectedIndex to
      ' 0 fires dgStories_SelectionChanged, so after every refresh the first story's beams are the
      ' ones shown.
      _allGroups = BeamSteelBridge.GetBeamGroups(_members, _grid)
      BuildStoryRows()
      ' Clearing ItemsSource first makes the grid re-read the list, which was refilled in place.
      dgStories.ItemsSource = Nothing : dgStories.ItemsSource = _storyRows
      If _storyRows.Count > 0 Then dgStories.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A beam with no record is never excluded; only a stored record with IsExcluded True hides it.
    ''' </summary>
    Private Function IsBeamExcluded(beamKey As String) As Boolean
      Dim data As BeamDesignData = Nothing
      Return _steelBeams.TryGetValue(beamKey, data) AndAlso data.IsExcluded
    End Function

    ' ════════════════════════════════════════════════════════════════
    '  TẦNG
    ' ════════════════════════════════════════════════════════════════

    Private Sub BuildStoryRows()
      ' First pass adds rows from the Z axes in ascending Coordinate order. It skips stories that
      ' have no groups and stories whose groups are all excluded.
      _storyRows.Clear()
      For Each ax In _grid.AxesZ.OrderBy(Function(a) a.Coordinate).ToList()
        Dim storyId = ax.Id
        Dim grps = _allGroups.Where(Function(g) g.StoryId = storyId).ToList()
        If grps.Count = 0 Then Continue For
        Dim visibleGrps = grps.Where(Function(g) Not IsBeamExcluded(g.BeamKey)).ToList()
        If visibleGrps.Count = 0 Then Continue For
        ' Counts only visible beams. For example, 5 groups with 1 excluded and 2 designed give
        ' BeamCount 4 and TrangThai "2/4".
        Dim desCnt As Integer = visibleGrps.Where(Function(g) _steelBeams.ContainsKey(g.BeamKey) AndAlso _steelBeams(g.BeamKey).HasDesign).Count()
        ' The coordinate is divided by 1000 and shown with one decimal, so 3600 becomes "3.6m",
        ' using the current culture's decimal separator.
        Dim elTxt = (ax.Coordinate / 1000.0).ToString("F1") & "m"
        _storyRows.Add(New StoryBeamRowVM With {
          .StoryId = storyId, .TenTang = ax.Name & " (" & elTxt & ")",
          .BeamCount = visibleGrps.Count, .DesignedCount = desCnt,
          .TrangThai = $"{desCnt}/{visibleGrps.Count}"
        })
      Next
      ' Second pass over groups whose StoryId got no row in the first pass. The set is updated as
      ' ids are added, so each such story gets exactly one row.
      Dim existingStoryIds = _storyRows.Select(Function(r) r.StoryId).ToHashSet()
      For Each grp In _allGroups.Where(Function(g) Not existingStoryIds.Contains(g.StoryId))
        Dim sid = grp.StoryId
        ' Each story id is handled once; later groups of the same story are skipped.
        If existingStoryIds.Contains(sid) Then Continue For
        existingStoryIds.Add(sid)
        ' Unlike the first pass, these counts include every group of the story, excluded ones too.
        Dim grps = _allGroups.Where(Function(g) g.StoryId = sid).ToList()
        If grps.Count = 0 Then Continue For
        Dim desCnt As Integer = grps.Where(Function(g) _steelBeams.ContainsKey(g.BeamKey) AndAlso _steelBeams(g.BeamKey).HasDesign).Count()
        Dim tenTang As String = ""
        ' Only "Mái" gets an elevation suffix. It comes from the last axis in AxesZ's own order,
        ' not from the highest coordinate.
        If sid = "Mái" Then
          Dim lastAxis = _grid.AxesZ.LastOrDefault()
          If lastAxis IsNot Nothing Then tenTang = " (" & (lastAxis.Coordinate / 1000.0).ToString("F1") & "m)"
        End If
        _storyRows.Add(New StoryBeamRowVM With {
          .StoryId = sid, .TenTang = sid & tenTang,
          .BeamCount = grps.Count, .DesignedCount = desCnt,
          .TrangThai = $"{desCnt}/{grps.Count}"
        })
      Next
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  DẦM
    ' ════════════════════════════════════════════════════════════════

    Private Sub LoadBeamsForStory(storyId As String)
      ' Lists only the story's non-excluded beams, in _allGroups order, and looks up each beam's
      ' record if one exists.
      _beamRows.Clear()
      Dim grps = _allGroups.Where(Function(g) g.StoryId = storyId AndAlso Not IsBeamExcluded(g.BeamKey)).ToList()
      For Each grp In grps
        Dim bd As BeamDesignData = Nothing : _steelBeams.TryGetValue(grp.BeamKey, bd)
        Dim tietDien As String = ""
        If grp.Spans.Count > 0 Then
          ' The section text comes from the first span only, with B and H rounded by CInt. For
          ' example, B 220.4 and H 400 give "220×400 mm".
          Dim sp = grp.Spans(0) : tietDien = $"{CInt(sp.B)}×{CInt(sp.H)} mm"
        End If
        ' The name falls back in this order: the design label (if designed and non-empty), the
        ' group's DisplayName, the first span's Name, then the BeamKey.
        _beamRows.Add(New BeamRowVM With {
          .BeamKey = grp.BeamKey,
          .TenDam = If(bd IsNot Nothing AndAlso bd.HasDesign AndAlso Not String.IsNullOrEmpty(bd.General.Label), bd.General.Label,
                 If(Not String.IsNullOrEmpty(grp.DisplayName), grp.DisplayName,
                 If(grp.Spans.Count > 0, grp.Spans(0).Name, grp.BeamKey))),
          .StoryId = storyId, .TenTang = grp.TenTang,
          .NhipCount = grp.Spans.Count, .TietDien = tietDien,
          .SoLuong = If(bd IsNot Nothing AndAlso bd.HasDesign, bd.General.Quantity, 1),
          .HasDesign = (bd IsNot Nothing AndAlso bd.HasDesign),
          .TrangThai = If(bd IsNot Nothing AndAlso bd.HasDesign, "✓ Đã bố trí", "Chưa bố trí")
        })
      Next
      dgBeams.ItemsSource = Nothing : dgBeams.ItemsSource = _beamRows

      ' The header uses the axis name when the story is a Z axis, otherwise the raw story id, such
      ' as "Mái".
      Dim ax = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = storyId)
      lblBeamHeader.Text = "Dầm — " & If(ax IsNot Nothing, ax.Name, storyId)
    End Sub

    ''' <summary>
    ''' Updates the counts on the existing rows without rebuilding them. It counts every group of
    ''' each story, excluded ones included, and leaves BeamCount as it was built.
    ''' </summary>
    Private Sub RefreshStoryStatus()
      For Each sr In _storyRows
        Dim storyId = sr.StoryId
        Dim grps = _allGroups.Where(Function(g) g.StoryId = storyId).ToList()
        Dim desCnt As Integer = grps.Where(Function(g) _steelBeams.ContainsKey(g.BeamKey) AndAlso _steelBeams(g.BeamKey).HasDesign).Count()
        sr.TrangThai = $"{desCnt}/{grps.Count}" : sr.DesignedCount = desCnt
      Next
      ' Items.Refresh redraws the rows so the edited TrangThai and DesignedCount values appear.
      dgStories.Items.Refresh()
    End Sub

    ''' <summary>
    ''' Sync tiết diện cắt ngang từ GridSystem (Member._B/_H) vào SpanData.
    ''' Gọi trước mỗi lần mở form thiết kế để dữ liệu luôn mới nhất.
    ''' </summary>
    Private Sub SyncSpanSections(data As BeamDesignData, grp As BeamGroupInfo)
      ' Copies B and H index by index over the shorter of the two span lists. For example, 3
      ' stored spans against 4 model spans updates only spans 0 to 2.
      For i = 0 To Math.Min(data.Spans.Count, grp.Spans.Count) - 1
        data.Spans(i).Section.B = grp.Spans(i).B
        data.Spans(i).Section.H = grp.Spans(i).H
      Next
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  SELECTION EVENTS
    ' ════════════════════════════════════════════════════════════════

    Private Sub dgStories_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
      ' Ignores the change made by SelectBeam, which loads the beams itself.
      If _suppressEvents Then Exit Sub
      Dim row = TryCast(dgStories.SelectedItem, StoryBeamRowVM)
      If row Is Nothing Then Exit Sub
      LoadBeamsForStory(row.StoryId)
      ' Reloads the beam grid, then highlights the whole story in the 3D owner when there is one.
      If _khungWpf IsNot Nothing Then _khungWpf.HighlightStory(row.StoryId)
    End Sub

    Private Sub dgBeams_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
      ' Highlighting is the only effect, so without a 3D owner nothing happens. Otherwise every
      ' member Id of the beam's spans is passed.
      If _khungWpf Is Nothing Then Exit Sub
      Dim row = TryCast(dgBeams.SelectedItem, BeamRowVM)
      If row Is Nothing Then Exit Sub
      Dim grp = _allGroups.FirstOrDefault(Function(g) g.BeamKey = row.BeamKey)
      If grp IsNot Nothing Then
        _khungWpf.HighlightBeam(grp.Spans.Select(Function(m) m.Id).ToList())
      End If
    End Sub

    Private Function GetSelectedBeamRow() As BeamRowVM
      Return TryCast(dgBeams.SelectedItem, BeamRowVM)
    End Function

    Private Function GetSelectedStoryRow() As StoryBeamRowVM
      Return TryCast(dgStories.SelectedItem, StoryBeamRowVM)
    End Function

    ' ════════════════════════════════════════════════════════════════
    '  BUTTON HANDLERS — Thiết kế
    ' ════════════════════════════════════════════════════════════════

    Private Sub btnThietKe_Click(sender As Object, e As RoutedEventArgs)
      Dim row = GetSelectedBeamRow()
      If row Is Nothing Then
        MessageBox.Show("Vui lòng chọn một dầm cần thiết kế.",
                        "Chưa chọn dầm", MessageBoxButton.OK, MessageBoxImage.Information)
        Return
      End If

      Dim grp = _allGroups.FirstOrDefault(Function(g) g.BeamKey = row.BeamKey)
      If grp Is Nothing Then Return

      ' A beam opened for the first time gets a default record built from its spans, stored before
      ' any editing.
      If Not _steelBeams.ContainsKey(row.BeamKey) Then
        _steelBeams(row.BeamKey) = BeamSteelBridge.CreateDefaultFromSpans(grp.Spans, _grid, grp.DisplayName, grp.StoryId)
      End If
      Dim data = _steelBeams(row.BeamKey)

      ' On a span-count mismatch, a designed record prompts the user: Yes replaces it with a
      ' default, and No keeps the old record, which SyncSpanSections then updates only over the
      ' shared spans. An undesigned record is replaced silently.
      If data.Spans.Count <> grp.Spans.Count Then
        If data.HasDesign Then
          Dim msg = "Số nhịp trong mô hình 3D đã thay đổi:" & vbLf &
                    $"  Thiết kế cũ: {data.Spans.Count} nhịp" & vbLf &
                    $"  Mô hình hiện tại: {grp.Spans.Count} nhịp" & vbLf & vbLf &
                    "Dữ liệu thiết kế cũ không còn hợp lệ." & vbLf &
                    "Bấm Yes để reset về chưa thiết kế, No để vẫn mở data cũ."
          Dim result = MessageBox.Show(msg, "Số nhịp thay đổi",
                                       MessageBoxButton.YesNo, MessageBoxImage.Warning)
          If result = MessageBoxResult.Yes Then
            _steelBeams(row.BeamKey) = BeamSteelBridge.CreateDefaultFromSpans(grp.Spans, _grid, grp.DisplayName, grp.StoryId)
            data = _steelBeams(row.BeamKey)
            ' The reset record is undesigned, so the row is marked at once, even if the editor is
            ' cancelled later.
            row.HasDesign = False : row.TrangThai = "Chưa bố trí"
            dgBeams.Items.Refresh()
          End If
        Else
          _steelBeams(row.BeamKey) = BeamSteelBridge.CreateDefaultFromSpans(grp.Spans, _grid, grp.DisplayName, grp.StoryId)
          data = _steelBeams(row.BeamKey)
        End If
      End If

      ' Section sizes are refreshed from the model every time, before the editor opens.
      SyncSpanSections(data, grp)

      ' EL is filled only while it is zero: from the story's Z axis, or for "Mái" from the last
      ' axis, divided by 1000. For example, 10500 gives 10.5.
      If data.General.EL = 0 Then
        Dim ax = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = grp.StoryId)
        If ax Is Nothing AndAlso grp.StoryId = "Mái" Then ax = _grid.AxesZ.LastOrDefault()
        If ax IsNot Nothing Then data.General.EL = CDec(ax.Coordinate / 1000.0)
      End If

      If String.IsNullOrEmpty(data.General.AxisLabel) Then
        data.General.AxisLabel = grp.DisplayName
        data.General.AxisLabelEnable = True
      End If

      ' Support labels are filled only for axis-based spans (UseAbsolutePos False) and only where
      ' empty. Support 0 takes the first span's start axis, support i in between takes span i-1's
      ' end axis, and support n (n = span count) takes the last span's end axis. With 3 spans,
      ' supports 0 to 3 take span 0's start, then the ends of spans 0, 1 and 2.
      If grp.Spans.Count > 0 AndAlso Not grp.Spans(0).UseAbsolutePos Then
        For i = 0 To data.Supports.Count - 1
          If String.IsNullOrEmpty(data.Supports(i).AxisLabel) Then
            Dim axId As String = ""
            If i = 0 Then axId = grp.Spans(0).AxisIdStart
            If i = grp.Spans.Count Then axId = grp.Spans(grp.Spans.Count - 1).AxisIdEnd
            If i > 0 AndAlso i < grp.Spans.Count Then axId = grp.Spans(i - 1).AxisIdEnd
            If Not String.IsNullOrEmpty(axId) Then
              data.Supports(i).AxisLabel = BeamSteelBridge.GetAxisNameFromId(axId, _grid)
              data.Supports(i).AxisLabelEnable = True
            End If
          End If
        Next
      End If

      ' The defaults written above are already in the stored record even if the editor is
      ' cancelled.
      Dim form As New BeamSteelDesignForm
      form.Initialize(row.BeamKey, grp.DisplayName, grp.Spans, _grid, data)
      form.Owner = Me

      ' On OK, the editor's ResultData replaces the stored record. The row, the story counts and
      ' the saved project then follow it.
      If form.ShowDialog() = True Then
        _steelBeams(row.BeamKey) = form.ResultData
        row.HasDesign = form.ResultData.HasDesign
        row.TenDam = form.ResultData.General.Label
        row.SoLuong = form.ResultData.General.Quantity
        row.TrangThai = If(row.HasDesign, "✓ Đã bố trí", "Chưa bố trí")
        dgBeams.Items.Refresh()
        RefreshStoryStatus()
        If _khungWpf IsNot Nothing Then _khungWpf.SaveProjectNow()
      End If
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  BUTTON HANDLERS — Vẽ
    ' ════════════════════════════════════════════════════════════════

    Private Sub btnVeDamNay_Click(sender As Object, e As RoutedEventArgs)
      ' Each drawing button first calls Kiem_Tra_Ban_Quyen99. If it returns False, the Active_main
      ' window is shown through AutoCAD's modal dialog call and nothing is drawn.
      Dim chkHD As New Active_main
      If chkHD.Kiem_Tra_Ban_Quyen99() = False Then
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(chkHD)
        Exit Sub
      End If

      Dim row = GetSelectedBeamRow()
      If row Is Nothing Then
        MessageBox.Show("Vui lòng chọn một dầm để vẽ.",
                        "Chưa chọn dầm", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      ' Drawing needs a designed record; a missing or undesigned record stops here with a message.
      If Not _steelBeams.ContainsKey(row.BeamKey) OrElse Not _steelBeams(row.BeamKey).HasDesign Then
        MessageBox.Show("Vui lòng thiết kế thép dầm này trước khi vẽ.",
                        "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      DrawBeams(New List(Of String) From {row.BeamKey})
    End Sub

    Private Sub btnVeTangNay_Click(sender As Object, e As RoutedEventArgs)
      Dim chkHD As New Active_main
      If chkHD.Kiem_Tra_Ban_Quyen99() = False Then
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(chkHD)
        Exit Sub
      End If

      Dim storyRow = GetSelectedStoryRow()
      If storyRow Is Nothing Then Exit Sub

      ' Takes every designed beam of the story. IsExcluded is not checked, so hidden designed
      ' beams are drawn as well.
      Dim keys = _allGroups _
        .Where(Function(g) g.StoryId = storyRow.StoryId AndAlso _steelBeams.ContainsKey(g.BeamKey) AndAlso _steelBeams(g.BeamKey).HasDesign) _
        .Select(Function(g) g.BeamKey).ToList()

      If keys.Count = 0 Then
        MessageBox.Show("Không có dầm nào đã thiết kế trong tầng này.",
                        "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      DrawBeams(keys)
    End Sub

    Private Sub btnVeTatCa_Click(sender As Object, e As RoutedEventArgs)
      Dim chkHD As New Active_main
      If chkHD.Kiem_Tra_Ban_Quyen99() = False Then
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(chkHD)
        Exit Sub
      End If

      ' Takes every designed record across all stories, in dictionary order, hidden or not.
      Dim keys = _steelBeams.Where(Function(kv) kv.Value.HasDesign).Select(Function(kv) kv.Key).ToList()
      If keys.Count = 0 Then
        MessageBox.Show("Chưa có dầm nào được thiết kế.",
                        "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      DrawBeams(keys)
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  BUTTON HANDLERS — Xóa / Copy tầng (full)
    ' ════════════════════════════════════════════════════════════════

    Private Sub btnXoaTang_Click(sender As Object, e As RoutedEventArgs)
      Dim storyRow = GetSelectedStoryRow()
      If storyRow Is Nothing Then Exit Sub

      Dim grps = _allGroups.Where(Function(g) g.StoryId = storyRow.StoryId).ToList()
      Dim beamCount = grps.Count
      Dim result = MessageBox.Show($"Ẩn tầng {storyRow.TenTang} ({beamCount} dầm) khỏi danh sách? Dữ liệu thiết kế vẫn được giữ.",
                                   "Xác nhận ẩn tầng", MessageBoxButton.YesNo, MessageBoxImage.Warning)
      If result <> MessageBoxResult.Yes Then Exit Sub

      ' Hiding a story only sets IsExcluded on its beams. Beams without a record get a blank
      ' record flagged IsExcluded, so the flag can be stored; no design data is removed.
      For Each grp In _allGroups.Where(Function(g) g.StoryId = storyRow.StoryId).ToList()
        If Not _steelBeams.ContainsKey(grp.BeamKey) Then
          _steelBeams(grp.BeamKey) = New BeamDesignData With {.IsExcluded = True}
        Else
          _steelBeams(grp.BeamKey).IsExcluded = True
        End If
      Next

      ' The rebuild drops the hidden story from the list, and the first remaining story becomes
      ' selected.
      RefreshAll()
      If _khungWpf IsNot Nothing Then _khungWpf.SaveProjectNow()
    End Sub

    Private Sub btnCopyTang_Click(sender As Object, e As RoutedEventArgs)
      Dim storyRow = GetSelectedStoryRow()
      If storyRow Is Nothing Then Exit Sub

      ' Only designed beams of the source story are copied; undesigned ones are ignored.
      Dim sourceGroups = _allGroups.Where(Function(g) g.StoryId = storyRow.StoryId AndAlso _steelBeams.ContainsKey(g.BeamKey) AndAlso _steelBeams(g.BeamKey).HasDesign).ToList()
      If sourceGroups.Count = 0 Then
        MessageBox.Show("Tầng này chưa có dầm nào được thiết kế.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      ' The targets are every other StoryId that has groups, hidden stories included. Their labels
      ' use the same format as the story rows.
      Dim targetStoryIds = _allGroups.Select(Function(g) g.StoryId).Distinct().Where(Function(sid) sid <> storyRow.StoryId).ToList()
      Dim pickItems = targetStoryIds.Select(Function(sid)
                                              Dim ax = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = sid)
                                              Dim coordStr As String = ""
                                              If ax IsNot Nothing Then
                                                coordStr = " (" & (ax.Coordinate / 1000).ToString("F1") & "m)"
                                              ElseIf sid = "Mái" Then
                                                Dim lastAx = _grid.AxesZ.LastOrDefault()
                                                If lastAx IsNot Nothing Then coordStr = " (" & (lastAx.Coordinate / 1000).ToString("F1") & "m)"
                                              End If
                                              Dim sName = If(ax IsNot Nothing, ax.Name, sid)
                                              Return New PickItem With {.Key = sid, .Display = sName & coordStr}
                                            End Function).ToList()
      If pickItems.Count = 0 Then
        MessageBox.Show("Không có tầng nào khác trong mô hình 3D.", "Không có tầng đích", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      Dim targetStory = ShowPickDialog("Copy thiết kế tầng", $"Copy {sourceGroups.Count} dầm từ {storyRow.TenTang} sang tầng (ghi đè):", pickItems)
      If targetStory Is Nothing Then Exit Sub

      Dim ax2 = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = targetStory)
      If ax2 Is Nothing AndAlso targetStory = "Mái" Then ax2 = _grid.AxesZ.LastOrDefault()
      Dim displayName As String = pickItems.FirstOrDefault(Function(i) i.Key = targetStory)?.Display

      Dim confirm = MessageBox.Show(
                    $"Ghi đè toàn bộ dầm tầng {displayName}?" & vbLf &
                    $"Dầm cũ sẽ bị xóa, thay bằng {sourceGroups.Count} dầm từ {storyRow.TenTang}.",
                    "Xác nhận ghi đè", MessageBoxButton.YesNo, MessageBoxImage.Warning)
      If confirm <> MessageBoxResult.Yes Then Exit Sub

      ' This is an overwrite. Every beam of the target story is hidden first, then each source
      ' beam is cloned onto the target beam with the same AxisIdPerp, which makes that beam
      ' visible again. For example, sources on perpendicular axes A, B and C copied to a story
      ' with beams on A and C give 2/3 copied, and any target beam without a match stays hidden.
      For Each grp In _allGroups.Where(Function(g) g.StoryId = targetStory).ToList()
        If Not _steelBeams.ContainsKey(grp.BeamKey) Then
          _steelBeams(grp.BeamKey) = New BeamDesignData With {.IsExcluded = True}
        Else
          _steelBeams(grp.BeamKey).IsExcluded = True
        End If
      Next

      Dim copied As Integer = 0
      For Each srcGrp In sourceGroups
        ' Only the first target group with a matching AxisIdPerp receives the clone.
        Dim tgtGrp = _allGroups.FirstOrDefault(Function(g) g.StoryId = targetStory AndAlso g.AxisIdPerp = srcGrp.AxisIdPerp)
        If tgtGrp Is Nothing Then Continue For
        Dim clone = CloneBeamData(_steelBeams(srcGrp.BeamKey))
        clone.IsExcluded = False
        ' The clone keeps the source's label and spans but takes the target story's elevation, for
        ' example 7200 becomes 7.2.
        If ax2 IsNot Nothing Then clone.General.EL = CDec(ax2.Coordinate / 1000.0)
        _steelBeams(tgtGrp.BeamKey) = clone
        copied += 1
      Next

      MessageBox.Show($"Đã copy {copied}/{sourceGroups.Count} dầm từ {storyRow.TenTang} → {displayName}.",
                      "Hoàn tất", MessageBoxButton.OK, MessageBoxImage.Information)
      ' RefreshAll selects the first story, so the source story is selected again afterward.
      RefreshAll()

      Dim newStoryRow = _storyRows.FirstOrDefault(Function(r) r.StoryId = storyRow.StoryId)
      If newStoryRow IsNot Nothing Then dgStories.SelectedItem = newStoryRow
      If _khungWpf IsNot Nothing Then _khungWpf.SaveProjectNow()
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  BUTTON HANDLERS — Phục hồi tầng
    ' ════════════════════════════════════════════════════════════════

    Private Sub btnPhucHoiTang_Click(sender As Object, e As RoutedEventArgs)
      ' A story counts as hidden when it has groups but no row in _storyRows.
      Dim excludedStoryIds = _allGroups.Select(Function(g) g.StoryId).Distinct() _
          .Where(Function(sid) Not _storyRows.Any(Function(r) r.StoryId = sid)).ToList()

      If excludedStoryIds.Count = 0 Then
        MessageBox.Show("Không có tầng nào đang bị ẩn.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      Dim pickItems = excludedStoryIds.Select(Function(sid)
                                                Dim ax = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = sid)
                                                Dim coordStr As String = ""
                                                If ax IsNot Nothing Then
                                                  coordStr = " (" & (ax.Coordinate / 1000).ToString("F1") & "m)"
                                                ElseIf sid = "Mái" Then
                                                  Dim lastAx = _grid.AxesZ.LastOrDefault()
                                                  If lastAx IsNot Nothing Then coordStr = " (" & (lastAx.Coordinate / 1000).ToString("F1") & "m)"
                                                End If
                                                Dim displayName = If(ax IsNot Nothing, ax.Name, sid)
                                                Return New PickItem With {.Key = sid, .Display = displayName & coordStr}
                                              End Function).ToList()

      Dim selectedStory = ShowPickDialog("Thêm tầng lại", "Chọn tầng muốn hiển thị lại:", pickItems)
      If selectedStory Is Nothing Then Exit Sub

      ' Unflags only beams that have a record, and clears every beam of the story, including beams
      ' that were hidden one by one.
      For Each grp In _allGroups.Where(Function(g) g.StoryId = selectedStory).ToList()
        If _steelBeams.ContainsKey(grp.BeamKey) Then _steelBeams(grp.BeamKey).IsExcluded = False
      Next

      RefreshAll()
      If _khungWpf IsNot Nothing Then _khungWpf.SaveProjectNow()
    End Sub

    Private Sub btnPhucHoiDam_Click(sender As Object, e As RoutedEventArgs)
      Dim storyRow = GetSelectedStoryRow()
      If storyRow Is Nothing Then
        MessageBox.Show("Vui lòng chọn một tầng trước.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      ' Lists the story's excluded beams, each marked with ✓ if it has a design or — if not.
      Dim excludedBeams = _allGroups.Where(Function(g) g.StoryId = storyRow.StoryId AndAlso IsBeamExcluded(g.BeamKey)).ToList()
      If excludedBeams.Count = 0 Then
        MessageBox.Show($"Không có dầm nào đang bị ẩn trong tầng {storyRow.TenTang}.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      Dim pickItems = excludedBeams.Select(Function(g)
                                             Dim bd As BeamDesignData = Nothing : _steelBeams.TryGetValue(g.BeamKey, bd)
                                             Dim displayName = If(bd IsNot Nothing AndAlso Not String.IsNullOrEmpty(bd.General.Label), bd.General.Label, g.DisplayName)
                                             Dim statusText = If(bd IsNot Nothing AndAlso bd.HasDesign, " ✓", " —")
                                             Return New PickItem With {.Key = g.BeamKey, .Display = displayName & statusText}
                                           End Function).ToList()

      Dim selectedBeam = ShowPickDialog("Thêm dầm lại", $"Chọn dầm muốn hiển thị lại trong tầng {storyRow.TenTang}:", pickItems)
      If selectedBeam Is Nothing Then Exit Sub

      ' Only this beam is unflagged. The grid and the counts are refreshed without a full rebuild,
      ' so the selected story stays.
      If _steelBeams.ContainsKey(selectedBeam) Then _steelBeams(selectedBeam).IsExcluded = False
      LoadBeamsForStory(storyRow.StoryId)
      RefreshStoryStatus()
      If _khungWpf IsNot Nothing Then _khungWpf.SaveProjectNow()
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  BUTTON HANDLERS — Xóa / Copy dầm (full)
    ' ════════════════════════════════════════════════════════════════

    Private Sub btnXoaDam_Click(sender As Object, e As RoutedEventArgs)
      Dim row = GetSelectedBeamRow()
      If row Is Nothing Then Exit Sub
      Dim msg = If(_steelBeams.ContainsKey(row.BeamKey) AndAlso _steelBeams(row.BeamKey).HasDesign,
                 $"Ẩn dầm [{row.TenDam}] khỏi danh sách? Dữ liệu thiết kế vẫn được giữ.",
                 $"Ẩn dầm [{row.TenDam}] khỏi danh sách?")
      Dim result = MessageBox.Show(msg, "Xác nhận ẩn dầm", MessageBoxButton.YesNo, MessageBoxImage.Warning)
      If result <> MessageBoxResult.Yes Then Exit Sub

      ' As with hiding a story, a beam without a record gets a blank record just to carry the
      ' flag.
      If Not _steelBeams.ContainsKey(row.BeamKey) Then
        _steelBeams(row.BeamKey) = New BeamDesignData With {.IsExcluded = True}
      Else
        _steelBeams(row.BeamKey).IsExcluded = True
      End If

      ' The story selection is unchanged, so only its beam list and the status counts are
      ' refreshed.
      Dim storyRow = GetSelectedStoryRow()
      If storyRow IsNot Nothing Then LoadBeamsForStory(storyRow.StoryId)
      RefreshStoryStatus()
      If _khungWpf IsNot Nothing Then _khungWpf.SaveProjectNow()
    End Sub

    Private Sub btnCopyDam_Click(sender As Object, e As RoutedEventArgs)
      Dim row = GetSelectedBeamRow()
      If row Is Nothing Then Exit Sub
      If Not _steelBeams.ContainsKey(row.BeamKey) OrElse Not _steelBeams(row.BeamKey).HasDesign Then
        MessageBox.Show("Dầm này chưa có thiết kế để copy.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      Dim srcGrp = _allGroups.FirstOrDefault(Function(g) g.BeamKey = row.BeamKey)
      ' Falls back to the row's StoryId when the group is no longer in _allGroups.
      Dim currentStoryId As String = If(srcGrp IsNot Nothing, srcGrp.StoryId, row.StoryId)

      ' The targets are the other beams of the same story, hidden or not, listed by DisplayName.
      Dim items = _allGroups.Where(Function(g) g.BeamKey <> row.BeamKey AndAlso g.StoryId = currentStoryId) _
                  .Select(Function(g) New PickItem With {.Key = g.BeamKey, .Display = g.DisplayName}).ToList()

      If items.Count = 0 Then
        MessageBox.Show("Không có dầm nào khác trong tầng này để copy vào.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
        Exit Sub
      End If

      Dim targetKey = ShowPickDialog("Copy thiết kế dầm", $"Copy từ [{row.TenDam}] vào dầm trong tầng:", items)
      If targetKey Is Nothing Then Exit Sub

      Dim targetGrp = _allGroups.FirstOrDefault(Function(g) g.BeamKey = targetKey)
      Dim targetName = If(targetGrp IsNot Nothing, targetGrp.DisplayName, targetKey)
      Dim confirm = MessageBox.Show($"Copy từ [{row.TenDam}] → [{targetName}]? Dữ liệu cũ sẽ bị thay thế.",
                                     "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question)
      If confirm <> MessageBoxResult.Yes Then Exit Sub

      ' The clone replaces any record the target had. It takes the target's DisplayName as its
      ' label and the target story's axis elevation; spans, supports and the source's IsExcluded
      ' value are copied unchanged.
      Dim clone = CloneBeamData(_steelBeams(row.BeamKey))
      If targetGrp IsNot Nothing Then
        clone.General.Label = targetGrp.DisplayName
        Dim tgAx = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = targetGrp.StoryId)
        If tgAx IsNot Nothing Then clone.General.EL = CDec(tgAx.Coordinate / 1000.0)
      End If
      _steelBeams(targetKey) = clone

      Dim selRow = GetSelectedStoryRow()
      If selRow IsNot Nothing Then LoadBeamsForStory(selRow.StoryId)
      RefreshStoryStatus()
      If _khungWpf IsNot Nothing Then _khungWpf.SaveProjectNow()
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  CẤU HÌNH & ĐÓNG
    ' ════════════════════════════════════════════════════════════════

    Private Sub btnCaiDat_Click(sender As Object, e As RoutedEventArgs)
      Dim form As New BeamDrawConfigForm()
      form.Initialize(_config)
      form.Owner = Me
      ' The configuration is replaced only on OK. It is used by the next DrawBeams call.
      If form.ShowDialog() = True Then _config = form.ResultConfig
    End Sub

    Private Sub btnDong_Click(sender As Object, e As RoutedEventArgs)
      Me.Close()
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  VẼ BẢN VẼ
    ' ════════════════════════════════════════════════════════════════

    Private Sub DrawBeams(beamKeys As List(Of String))
      ' The scale comes from txtScale. Text that fails to parse makes TryParse set 0, which is
      ' turned back into 30, as is any negative value. For example, "50" gives 50 and "abc" gives
      ' 30; CInt rounds fractions.
      Dim scaleVal As Double = 30
      Double.TryParse(Me.txtScale.Text.Trim(), scaleVal)
      If scaleVal <= 0 Then scaleVal = 30
      _config.DrawScale = CInt(scaleVal)

      ' Drawing needs an active AutoCAD document; without one, nothing changes and the windows
      ' stay open.
      Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
      If doc Is Nothing Then Exit Sub

      ' Both windows are hidden so the user can pick a point in the drawing; the Finally block
      ' shows them again.
      If _ownerWindow IsNot Nothing Then _ownerWindow.Hide()
      Me.Hide()

      Try
        ' The document lock covers all drawing work and is released when the Using block exits,
        ' including on error or early exit.
        Using docLoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock = doc.LockDocument()

          ' 1. Apply global draw settings
          SYS_Draw_Scale = _config.DrawScale
          ' All size globals scale linearly with the drawing scale, and the factor is scale/25.
          ' For example, scale 50 gives factor 2, SYS_D_TextH_SM 125, SYS_D_TextH_BIG 250 and
          ' SYS_DIMSTYLE "SDIM50".
          SYS_Draw_Scale_factor = SYS_Draw_Scale / 25
          SYS_DIMSTYLE = "SDIM" & CStr(SYS_Draw_Scale)

          Khoi_Tao_sxcad()
          Khoi_Tao_Dim_Style(SYS_Draw_Scale)
          ' A second dimension style, with "25" appended to the name, is created only when the
          ' scale is not 25. At 25, the sub style is the main style.
          If Not SYS_Draw_Scale = 25 Then
            SYS_DIMSTYLE_SUB = "SDIM" & CStr(SYS_Draw_Scale) & "25"
            Create_Dim_Style_Sub()
          Else
            SYS_DIMSTYLE_SUB = SYS_DIMSTYLE
          End If
          SYS_D_TextH_SM = 2.5 * SYS_Draw_Scale
          SYS_D_TextH_BIG = 5 * SYS_Draw_Scale
          SYS_D_TextH_MID = 4 * SYS_Draw_Scale
          SYS_D_TextFoot = 0.8 * SYS_Draw_Scale
          SYS_D_DimFoot1 = 8 * SYS_Draw_Scale
          SYS_D_DimFoot2 = 6 * SYS_Draw_Scale
          SYS_DB_H1 = 4 * SYS_Draw_Scale
          SYS_DB_H2 = 6 * SYS_Draw_Scale
          SYS_DB_H3 = 6 * SYS_Draw_Scale
          SYS_DB_H4 = 4 * SYS_Draw_Scale
          SYS_DB_H5 = 4 * SYS_Draw_Scale
          SYS_DB_H6 = 6 * SYS_Draw_Scale
          SYS_Break_At_Lenght = 6 * SYS_Draw_Scale
          SYS_Bar_Ao1 = SYS_Bar_Ao * SYS_Draw_Scale / 25
          SYS_Bar_Ao2 = SYS_Bar_Ao * SYS_Draw_Scale / 25

          ' If SYS_GET_OUT is set after the point request, drawing stops. Leaving from inside
          ' Using and Try still releases the lock and runs Finally, so the windows reappear.
          Dim pOrg = Get_Point("Chọn điểm đặt bản vẽ dầm")
          If SYS_GET_OUT Then Exit Sub

          Dim x_org As Decimal = pOrg.X
          Dim y_org As Decimal = pOrg.Y
          Dim y_line As Decimal = y_org
          ' Reset once per run, before any beam is drawn.
          TK_Num = 0

          For Each beamKey In beamKeys
            If Not _steelBeams.ContainsKey(beamKey) Then Continue For
            Dim data = _steelBeams(beamKey)
            If Not data.HasDesign Then Continue For

            ' Sync tiết diện mới nhất từ GridSystem trước khi vẽ
            Dim grp = _allGroups.FirstOrDefault(Function(g) g.BeamKey = beamKey)
            ' Sections are synced from the model again right before drawing, the same step used
            ' before editing.
            If grp IsNot Nothing Then SyncSpanSections(data, grp)

            ' Loads this beam's data and the configuration into the globals that the draw routines
            ' read, so it must come just before each beam's draw call.
            BeamSteelBridge.PopulateGlobals(data, _config)

            ' 2. Draw: Full Beam = mặt bằng, Section = mặt cắt
            ' 3. Next beams placed BELOW
            If data.General.FullBeam Then
              Draw_Full_Beam_Ex(x_org, y_line)
            Else
              Draw_Section_Beam_Ex(x_org, y_line)
            End If
            ' Each next beam goes below the previous one. The step is twice the drawn height
            ' (Max_Y − Min_Y, as left by the draw call) times the factor, plus 5000. For example,
            ' a height of 800 at factor 1.2 moves down 2·800·1.2 + 5000 = 6920.
            y_line = y_line - (2 * (Max_Y - Min_Y) * SYS_Draw_Scale_factor + 5000)
          Next

          ' 4. Bảng thống kê
          Draw_Thong_Ke(New Autodesk.AutoCAD.Geometry.Point3d(x_org - 5000, y_org, 0))

          ' After the summary table is placed 5000 left of the picked point, the current color is
          ' set back to BYLAYER.
          Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CECOLOR", "BYLAYER")
        End Using
      Catch ex As System.Exception
        ' Any failure during drawing is shown as a message. The lock is already released and the
        ' windows are restored in Finally.
        System.Windows.MessageBox.Show("Lỗi vẽ dầm: " & ex.Message, "Lỗi",
                                          MessageBoxButton.OK, MessageBoxImage.Error)
      Finally
        ' Runs on every exit path, so both windows come back after drawing, a cancel or an error.
        Me.Show()
        If _ownerWindow IsNot Nothing Then _ownerWindow.Show()
      End Try
    End Sub

  End Class

End Namespace
