' Handles story-by-story naming, plan navigation in the embedded 3D view, and copying one story's
' member and slab settings to other stories. AssignNamesForStory numbers the columns, beams and
' slabs above a story by grouping equal sections or spans in grid order. SetPlanView is reached
' from the plan menu and the next/previous buttons; it sets _currentStoryId, relabels the plan and
' apply buttons, and sends a script to the web view. btnApplyChanges_Click uses that id as the
' copy source, and ApplyStoryChanges writes to the chosen targets, renames them, then refreshes
' the grids and the 3D model. Scripts are sent only while _webReady is set.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Interop
Imports System.Windows.Input
Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    ' ═══════════════════════════════════════════════════════════════════
    '  BIẾN TRẠNG THÁI
    ' ═══════════════════════════════════════════════════════════════════


    ' ═══════════════════════════════════════════════════════════════════
    '  GÁN TÊN CỘT / DẦM / SÀN HÀNG LOẠT THEO TẦNG
    '  Quy tắc:
    '    Cột  : "C<tầngIndex>-<loại tiết diện>"   (vd C1-1, C1-2)
    '    Dầm  : "D<tầngIndex>-<loại tiết diện>"   (vd D1-1)
    '    Sàn  : "S<tầng trên>-<loại nhịp>"        (vd S2-1)
    ' ═══════════════════════════════════════════════════════════════════
    Private Sub AssignNamesForStory(storyZ As GridAxis)
        Dim zIdx = storyZ.Name.TrimStart("T"c)   ' "T1"→"1", "Tn"→"n"... trả về chuỗi số hoặc chữ

        ' ── CỘT: C<tầng>-<loại tiết diện B-H> ────────────────────────
        Dim colTypeDict As New Dictionary(Of String, Integer)  ' key=B|H|storyH
        ' Type numbers start at 1 for each call, so numbering restarts on every story. The key's
        ' story height is the same for every column here, so in practice columns group by B and H
        ' only.
        Dim aColCounter As Integer = 0
        ' The sort order fixes the numbering: each new B|H key gets the next number in the order
        ' met. For example, sections 300x300, 300x400, 300x300 give C1-1, C1-2, C1-1. The Id must
        ' have at least four "_" parts, with the X axis in part 2 and the Y axis in part 3.
        For Each m As Member In _members.Members _
            .Where(Function(mb) mb.IsActive AndAlso mb.Type = MemberType.Column AndAlso mb.StoryId = storyZ.Id) _
            .OrderBy(Function(mb) _grid.AxesX.FindIndex(Function(a) a Is Nothing OrElse a.Id = mb.Id.Split("_")(2))) _
            .ThenBy(Function(mb) _grid.AxesY.FindIndex(Function(a) a Is Nothing OrElse a.Id = mb.Id.Split("_")(3)))
            ' Phân loại theo key
            Dim key As String = $"{m.B}|{m.H}|{storyZ.StoryHeight}"
            If Not colTypeDict.ContainsKey(key) Then
                aColCounter += 1
                colTypeDict(key) = aColCounter
            End If
            ' The story part comes from zIdx, so a story named T3 gives names like C3-1 and C3-2.
            m.Name = $"C{zIdx}-{colTypeDict(key)}"
        Next

        ' ── DẦM: D<tầng>-<loại tiết diện B-H-span> ───────────────────
        Dim beamTypeDict As New Dictionary(Of String, Integer)
        ' This counter and beamTypeDict are shared by both beam passes below, so numbers from the
        ' second pass continue after those handed out in the first.
        Dim nBeamCounter As Integer = 0
        ' This pass measures each beam along X, from the X axis in Id part 2 to the X axis whose
        ' Id equals AxisIdEnd. For example, X axes at 0 and 6000 give spanL 6000 and key B|H|6000.
        ' If AxisIdEnd is not an X axis, the span is 0.
        For Each m As Member In _members.Members _
            .Where(Function(mb) mb.IsActive AndAlso mb.Type = MemberType.Beam AndAlso mb.StoryId = storyZ.Id) _
            .OrderBy(Function(mb) _grid.AxesY.FindIndex(Function(a) a Is Nothing OrElse a.Id = mb.Id.Split("_")(3))) _
            .ThenBy(Function(mb) _grid.AxesX.FindIndex(Function(a) a Is Nothing OrElse a.Id = mb.Id.Split("_")(2)))
            ' Dầm ngang (theo X): span = X2 - X1
            Dim ax1 As GridAxis = _grid.AxesX.FirstOrDefault(Function(a) a IsNot Nothing AndAlso a.Id = m.Id.Split("_")(2))
            Dim ax2 As GridAxis = _grid.AxesX.FirstOrDefault(Function(a) a IsNot Nothing AndAlso a.Id = m.AxisIdEnd)
            ' Rounding to whole units keeps nearly equal spans in one type: 5999.6 and 6000.2 both
            ' become 6000.
            Dim spanL As Double = If(ax1 IsNot Nothing AndAlso ax2 IsNot Nothing, Math.Round(ax2.Coordinate - ax1.Coordinate), 0)
            Dim bKey As String = $"{m.B}|{m.H}|{spanL}"
            If Not beamTypeDict.ContainsKey(bKey) Then
                nBeamCounter += 1
                beamTypeDict(bKey) = nBeamCounter
            End If
            m.Name = $"D{zIdx}-{beamTypeDict(bKey)}"
        Next
        ' Every active beam of the story goes through this second pass too, so the name set here
        ' is the one that stays. Keys already counted in the first pass keep their numbers.
        For Each m As Member In _members.Members _
            .Where(Function(mb) mb.IsActive AndAlso mb.Type = MemberType.Beam AndAlso mb.StoryId = storyZ.Id) _
            .OrderBy(Function(mb) _grid.AxesX.FindIndex(Function(a) a Is Nothing OrElse a.Id = mb.Id.Split("_")(2))) _
            .ThenBy(Function(mb) _grid.AxesY.FindIndex(Function(a) a Is Nothing OrElse a.Id = mb.Id.Split("_")(3)))
            ' Dầm dọc (theo Y): span = Y2 - Y1
            Dim ay1 As GridAxis = _grid.AxesY.FirstOrDefault(Function(a) a IsNot Nothing AndAlso a.Id = m.Id.Split("_")(3))
            Dim ay2 As GridAxis = _grid.AxesY.FirstOrDefault(Function(a) a IsNot Nothing AndAlso a.Id = m.AxisIdEnd)
            ' When either end axis is not found among the Y axes, the span is 0, and all such
            ' beams with equal B and H share one type.
            Dim spanL As Double = If(ay1 IsNot Nothing AndAlso ay2 IsNot Nothing, Math.Round(ay2.Coordinate - ay1.Coordinate), 0)
            Dim bKey As String = $"{m.B}|{m.H}|{spanL}"
            If Not beamTypeDict.ContainsKey(bKey) Then
                nBeamCounter += 1
                beamTypeDict(bKey) = nBeamCounter
            End If
            m.Name = $"D{zIdx}-{beamTypeDict(bKey)}"
        Next
        ' ── SÀN: S<tầng+1>-<loại nhịp> ──────────────────────────────
        Dim slabTypeDict As New Dictionary(Of String, Integer)
        Dim nSlabCounter As Integer = 0
        ' The axis is found by reference, not by Id. Slabs are named by the level above this
        ' story. With three Z axes and storyZ at index 0, storyLevel is AxesZ(1).Id. When storyZ
        ' is the last axis, storyLevel is "Mái". If storyZ is not in the list, iZ is -1 and
        ' AxesZ(0) is used.
        Dim iZ As Integer = _grid.AxesZ.FindIndex(Function(a) a Is storyZ)
        Dim storyLevel As String = If(iZ + 1 < _grid.AxesZ.Count, _grid.AxesZ(iZ + 1).Id, "Mái")
        ' Roof slabs get the prefix M. Otherwise the upper level's name is trimmed of leading T
        ' characters, so T2 gives S2-n.
        Dim sCellIdx As String = If(storyLevel = "Mái", "M", _grid.AxesZ.First(Function(a) a.Id = storyLevel).Name.TrimStart("T"c))
        ' Only active regular cells are named; cells with other roles keep their names.
        For Each sc As SlabCell In _slabCells.Cells _
            .Where(Function(c) c.IsActive AndAlso c.Role = SlabRole.Regular AndAlso c.StoryId = storyLevel) _
            .OrderBy(Function(c) _grid.AxesX.FindIndex(Function(a) a IsNot Nothing AndAlso a.Id = c.AxisX1Id)) _
            .ThenBy(Function(c) _grid.AxesY.FindIndex(Function(a) a IsNot Nothing AndAlso a.Id = c.AxisY1Id))
            ' Lấy span theo cả 2 chiều
            Dim ix1 As Integer = _grid.AxesX.FindIndex(Function(a) a IsNot Nothing AndAlso a.Id = sc.AxisX1Id)
            Dim iy1 As Integer = _grid.AxesY.FindIndex(Function(a) a IsNot Nothing AndAlso a.Id = sc.AxisY1Id)

            ' A cell needs a following axis to measure its span, so cells on a missing axis or on
            ' the last axis are skipped and keep their old names.
            If ix1 < 0 OrElse ix1 + 1 >= _grid.AxesX.Count Then Continue For
            If iy1 < 0 OrElse iy1 + 1 >= _grid.AxesY.Count Then Continue For

            ' The span runs to the next axis by index, not to a stored second axis, so cells
            ' spanning more than one bay are still measured over one bay.
            Dim spanLX As Double = Math.Round(_grid.AxesX(ix1 + 1).Coordinate - _grid.AxesX(ix1).Coordinate)
            Dim spanLY As Double = Math.Round(_grid.AxesY(iy1 + 1).Coordinate - _grid.AxesY(iy1).Coordinate)
            ' Order matters in the key: a 6000 by 4000 cell and a 4000 by 6000 cell become
            ' different types.
            Dim sKey As String = $"{spanLX}|{spanLY}"
            If Not slabTypeDict.ContainsKey(sKey) Then
                nSlabCounter += 1
                slabTypeDict(sKey) = nSlabCounter
            End If
            sc.Name = $"S{sCellIdx}-{slabTypeDict(sKey)}"
        Next

    End Sub
    ''' <summary>
    ''' Shows every story in 3D. Unlike the 3D menu entry, it leaves _currentStoryId unchanged, so
    ''' the apply and next/previous buttons still work from the last plan.
    ''' </summary>
    Private Sub btnView3D_Click(sender As Object, e As RoutedEventArgs)
        If Not _webReady Then Return
        webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('3d',null)")
    End Sub

    ''' <summary>
    ''' Button labels are updated even when the web view is not ready; only the script call depends
    ''' on _webReady.
    ''' </summary>
    Private Sub SetPlanView(storyId As String)
        _currentStoryId = storyId
        Select Case storyId
            ' The foundation and roof have no Z axis, so they are handled by their fixed ids
            ' before the axis lookup.
            Case "__FOUNDATION__"
                btn_ViewPlan.Content = "📐 Móng▾"
                btn_ApplyChanges.Content = "📋 Mặt bằng Móng"
                If _webReady Then webView3D.ExecuteScriptAsync("showOnlyStory('__FOUNDATION__');setView('foundation',null)")
                Return
            Case "Mái"
                btn_ViewPlan.Content = "📐 Mái▾"
                btn_ApplyChanges.Content = "📋 Áp dụng Mái cho..."
                If _webReady Then webView3D.ExecuteScriptAsync("showOnlyStory('Mái');setView('plan','Mái')")
                Return
        End Select
        ' For an id with no matching axis, the raw id is shown as the label. The id is put inside
        ' single quotes in the script, so a quote in an id would end the string.
        Dim zAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = storyId)
        Dim storyName = If(zAxis IsNot Nothing, zAxis.Name, storyId)
        btn_ViewPlan.Content = "📐 " & storyName & "▾"
        btn_ApplyChanges.Content = "📋 Áp dụng " & storyName & " cho..."
        If _webReady Then webView3D.ExecuteScriptAsync(
            "showOnlyStory('" & storyId & "');setView('plan','" & storyId & "')")
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on each click, so it always lists the current Z axes.
    ''' </summary>
    Private Sub btnViewPlan_Click(sender As Object, e As RoutedEventArgs)
        Dim cm As New ContextMenu()
        ' 3D
        Dim miD As New MenuItem With {.Header = "🧊 3D tổng thể"}
        AddHandler miD.Click, Sub(s2, e2)
                                  ' An empty _currentStoryId makes btnApplyChanges_Click ask for a
                                  ' source story, and the next/previous buttons treat it as a
                                  ' position outside the sequence.
                                  _currentStoryId = ""
                                  btn_ViewPlan.Content = "📐 Mặt bằng▾"
                                  If _webReady Then webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('3d',null)")
                              End Sub
        cm.Items.Add(miD)
        cm.Items.Add(New Separator())
        ' Tầng
        For Each zA In _grid.AxesZ
            Dim miP As New MenuItem With {.Header = "📐 Mặt bằng " & zA.Name}
            AddHandler miP.Click, Sub(s2, e2) SetPlanView(zA.Id)
            cm.Items.Add(miP)
        Next
        ' Mái
        If _grid.AxesZ.Count > 0 Then
            ' The roof entry appears only when stories exist, matching the rule in
            ' BuildStoryNavSequence.
            Dim miM As New MenuItem With {.Header = "📐 Mặt bằng Mái"}
            AddHandler miM.Click, Sub(s2, e2) SetPlanView("Mái")
            cm.Items.Add(miM)
        End If
        cm.Items.Add(New Separator())
        Dim miF As New MenuItem With {.Header = "🏗 Mặt bằng Móng"}
        AddHandler miF.Click, Sub(s2, e2) SetPlanView("__FOUNDATION__")
        cm.Items.Add(miF)
        cm.PlacementTarget = btn_ViewPlan
        cm.IsOpen = True
    End Sub

    ''' <summary>
    ''' With axes T1 and T2, the list is [__FOUNDATION__, T1 id, T2 id, Mái]. With no axes, it holds
    ''' only the foundation entry.
    ''' </summary>
    Private Function BuildStoryNavSequence() As List(Of String)
        ' Thứ tự hiển thị: Móng → T1 → T2 → ... → Mái
        Dim seq As New List(Of String)
        seq.Add("__FOUNDATION__")
        For Each zA In _grid.AxesZ
            seq.Add(zA.Id)
        Next
        If _grid.AxesZ.Count > 0 Then seq.Add("Mái")
        Return seq
    End Function

    Private Sub btnNextStory_Click(sender As Object, e As RoutedEventArgs)
        Dim seq = BuildStoryNavSequence()
        If seq.Count = 0 Then Return
        Dim idx = seq.IndexOf(_currentStoryId)
        ' From an unknown position, such as after the 3D view, Next goes to the foundation. At the
        ' last entry it stays there; it does not wrap around.
        Dim nextIdx = If(idx < 0, 0, Math.Min(idx + 1, seq.Count - 1))
        SetPlanView(seq(nextIdx))
    End Sub

    Private Sub btnPrevStory_Click(sender As Object, e As RoutedEventArgs)
        Dim seq = BuildStoryNavSequence()
        If seq.Count = 0 Then Return
        Dim idx = seq.IndexOf(_currentStoryId)
        ' From an unknown position, Previous goes to the last entry: the roof, or the foundation
        ' when there are no stories. At index 0 it stays there.
        Dim prevIdx = If(idx < 0, seq.Count - 1, Math.Max(idx - 1, 0))
        SetPlanView(seq(prevIdx))
    End Sub

    Private Sub btnApplyChanges_Click(sender As Object, e As RoutedEventArgs)
        If _currentStoryId = "" Then
            MessageBox.Show("Vui lòng chọn mặt bằng tầng nguồn trước (nút 📐 Mặt bằng▾).",
                            "Chưa chọn tầng", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        If _grid.AxesZ.Count = 0 Then
            MessageBox.Show("Chưa có tầng nào trong mô hình.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        Dim srcAxis As GridAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = _currentStoryId)
        Dim srcName As String = If(srcAxis IsNot Nothing, srcAxis.Name, _currentStoryId)

        ' Targets are every story except the source, plus the roof unless the roof is the source.
        ' With the foundation as source, every story is listed.
        Dim items As New List(Of StoryCheckItem)
        For Each za As GridAxis In _grid.AxesZ
            If za.Id <> _currentStoryId Then
                items.Add(New StoryCheckItem With {.Id = za.Id, .Name = za.Name, .IsSelected = False})
            End If
        Next
        If _currentStoryId <> "Mái" Then
            items.Add(New StoryCheckItem With {.Id = "Mái", .Name = "Mái", .IsSelected = False})
        End If

        Dim dlg As New ApplyChangesDialog(srcName, items) With {.Owner = Me}
        ' Nothing is copied unless the dialog closes with True and at least one target is checked.
        If dlg.ShowDialog() <> True OrElse dlg.SelectedTargetIds.Count = 0 Then Return
        ApplyStoryChanges(_currentStoryId, dlg.SelectedTargetIds, dlg.CopyColumns, dlg.CopyBeams, dlg.CopySlabs)
    End Sub

    Private Sub ApplyStoryChanges(sourceId As String, targetIds As List(Of String), copyCol As Boolean, copyBeam As Boolean, copySlab As Boolean)
        ' PushUndo is called before any member, slab or axis is changed.
        PushUndo()

        Dim srcAxis As GridAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = sourceId)
        Dim count As Integer = 0

        ' There is no IsActive filter here, so inactive source members are also copied, and their
        ' inactive state is carried to the targets.
        Dim srcMembers As List(Of Member) = _members.Members _
            .Where(Function(m) m.StoryId = sourceId AndAlso
                               ((copyCol AndAlso m.Type = MemberType.Column) OrElse
                                (copyBeam AndAlso m.Type = MemberType.Beam))).ToList()
        Dim srcSlabs As List(Of SlabCell) = _slabCells.Cells.Where(Function(s) s.StoryId = sourceId).ToList()

        For Each tgtId As String In targetIds
            For Each srcM As Member In srcMembers
                Dim found As Member
                If srcM.UseAbsolutePos Then
                    ' Dầm đặc biệt (chiếu)
                    found = _members.Members.FirstOrDefault(Function(a) a.IsActive AndAlso a.StoryId = tgtId AndAlso Not a.UseAbsolutePos AndAlso a.Id.StartsWith(srcM.Id))
                Else
                    ' Only the first active, non-absolute target member whose Id starts with the
                    ' source Id is updated; other matches are left as they are.
                    found = _members.Members.FirstOrDefault(Function(a) a.IsActive AndAlso a.StoryId = tgtId AndAlso Not a.UseAbsolutePos AndAlso a.Id.StartsWith(srcM.Id))
                End If
                If found IsNot Nothing Then
                    ' The name is cleared so that the renaming below, or the roof renaming, sets
                    ' it again from the copied section.
                    found.B = srcM.B : found.H = srcM.H : found.OffsetB1 = srcM.OffsetB1 : found.OffsetB1y = srcM.OffsetB1y : found.IsActive = srcM.IsActive : found.Name = ""
                End If
            Next

            If copySlab Then
                Dim srcPrefix As String = "SL_" & sourceId & "_"
                Dim tgtPrefix As String = "SL_" & tgtId & "_"
                For Each srcS As SlabCell In srcSlabs
                    ' Each source slab Id is expected to start with SL_<sourceId>_; the rest is
                    ' kept, so SL_<source>_x maps to SL_<target>_x. Targets without that slab are
                    ' skipped.
                    Dim tgtId_s As String = tgtPrefix & srcS.Id.Substring(srcPrefix.Length)
                    Dim tgtS = _slabCells.GetById(tgtId_s)
                    If tgtS IsNot Nothing Then
                        tgtS.Thickness = srcS.Thickness : tgtS.SlabOffset = srcS.SlabOffset : tgtS.IsActive = srcS.IsActive : tgtS.Name = ""
                    End If
                Next
            End If

            Dim targetAxis As GridAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = tgtId)
            If srcAxis IsNot Nothing AndAlso targetAxis IsNot Nothing Then
                ' The story's own slab thickness is copied whatever the copySlab choice is.
                targetAxis.SlabThickness = srcAxis.SlabThickness
            End If
            ' Gán lại tên theo quy tắc
            If targetAxis IsNot Nothing Then
                ' This renames the target's columns and beams and the slabs on the level above it,
                ' not the target's own slabs.
                AssignNamesForStory(targetAxis)
            ElseIf tgtId = "Mái" Then
                ' Gán DM-N cho dầm mái
                Dim rb2 As New Dictionary(Of String, Integer) : Dim rb2c As Integer = 0
                ' The roof has no Z axis, so its beams are numbered here by B and H only, in Id
                ' order. For example, 300|600, 300|600, 200|400 give DM-1, DM-1, DM-2. Roof slabs
                ' are not renamed here.
                For Each rm As Member In _members.Members _
                    .Where(Function(a) a.IsActive AndAlso a.StoryId = "Mái" AndAlso a.Type = MemberType.Beam) _
                    .OrderBy(Function(a) a.Id)
                    Dim rbk As String = $"{rm.B}|{rm.H}"
                    If Not rb2.ContainsKey(rbk) Then rb2c += 1 : rb2(rbk) = rb2c
                    rm.Name = $"DM-{rb2(rbk)}"
                Next
            End If
            ' Every target is counted, even when nothing in it matched the source.
            count += 1
        Next

        ' The refresh and the 3D resend run once, after all targets are written.
        RefreshAllGrids()
        RefreshStoryCombo()
        Send3DModel(True)
        SetStatus($"Đã áp dụng cho {count} tầng")
    End Sub

End Class
