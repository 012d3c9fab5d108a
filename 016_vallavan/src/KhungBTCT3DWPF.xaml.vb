' Names the members and slab cells of one storey and drives the storey views of the WebView2 3D
' panel in this window. AssignNamesForStory reads _grid, _members and _slabCells and writes Name
' on members and cells. SetPlanView records _currentStoryId, relabels the plan and apply buttons
' and, once _webReady is true, sends script to webView3D. The storey entries of the plan menu and
' the next and previous buttons all go through SetPlanView. btnApplyChanges_Click reads
' _currentStoryId, so a plan must be chosen that way before one storey's layout can be copied to
' others.
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Web.WebView2.Core
Imports vallavan.KHUNG_BTCT_3D
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports Acgi = Autodesk.AutoCAD.GraphicsInterface
Imports System.Collections.Generic
Imports System.Windows.Input
Imports Microsoft.Web.WebView2.Wpf
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

#Region " 1. COMMAND ENTRY "

    ''' <summary>
    ''' Numbers are per storey and per kind: each distinct key gets the next integer in the order
    ''' the sorted members are met, and members sharing a key share a name, so two 300x500 columns
    ''' on storey T3 with StoryHeight 3300 both get key 300|500|3300 and become C3-1.
    ''' </summary>
    Private Sub AssignNamesForStory(storyZ As GridAxis)
        ' TrimStart removes every leading T, so T3 gives 3, and a name without a leading T is used
        ' unchanged.
        Dim storyNum As String = storyZ.Name.TrimStart("T"c)

        ' Đếm tuần tự — Cột: "C{tần}-{n}"
        Dim colMap As New Dictionary(Of String, Integer)
        Dim colIdx = 0
        ' Beams on the storey are left out of this filter. The beam loops below give
        ' beams their D names. Order is by X axis index,
        ' then by Y axis index.
        For Each m As Member In _members.Members.Where(Function(m_) m_.IsBeam = False AndAlso HF2(m_).Z.Equals(storyZ.Id)).OrderBy(Function(m_) _grid.AxesX.FindIndex(Function(a) a.Id = m_.IDaxisX)).ThenBy(Function(m_) _grid.AxesY.FindIndex(Function(a) a.Id = m_.IDaxisY))
            Dim key = $"{m.B}|{m.H}|{storyZ.StoryHeight}"
            ' The first member with a new key takes the next number; later members with that key
            ' reuse it.
            If Not colMap.ContainsKey(key) Then colIdx += 1 : colMap(key) = colIdx
            m.Name = $"C{storyNum}-{colMap(key)}"
        Next

        ' Đếm tuần tự — Dầm hướng X: "D{tần}-{n}" (tiết diện + A,B)
        Dim beamXMap As New Dictionary(Of String, Integer)
        Dim bxIdx = 0
        ' Beams whose IDaxisY is not found among the Y axes are treated as X-direction beams;
        ' FindIndex gives -1 for all of them, so the first sort key ties and the order is in
        ' effect by X axis index.
        For Each m As Member In _members.Members.Where(Function(m_) m_.IsBeam = True AndAlso HF2(m_).Z.Equals(storyZ.Id) AndAlso _grid.AxesY.FindIndex(Function(a) a.Id = m_.IDaxisY) < 0).OrderBy(Function(m_) _grid.AxesY.FindIndex(Function(a) a.Id = m_.IDaxisY)).ThenBy(Function(m_) _grid.AxesX.FindIndex(Function(a) a.Id = m_.IDaxisX))
            Dim dxA = _grid.AxesX.FirstOrDefault(Function(a) a.Id = m.IDaxisX)
            Dim dxB = _grid.AxesX.FirstOrDefault(Function(a) a.Id = m.IJaxisX)
            ' Length is the rounded coordinate gap from the IDaxisX axis to the IJaxisX axis, or 0
            ' when either axis is missing; axes at 0 and 6000 give key B|H|6000.
            Dim lenX = If(dxA IsNot Nothing AndAlso dxB IsNot Nothing, Math.Round(dxB.Coordinate - dxA.Coordinate), 0.0)
            Dim key = $"{m.B}|{m.H}|{lenX}"
            If Not beamXMap.ContainsKey(key) Then bxIdx += 1 : beamXMap(key) = bxIdx
            m.Name = $"D{storyNum}-{beamXMap(key)}"
        Next

        ' Đếm tuần tự — Dầm hướng Y: "D{tần}-{n}" (tiết diện + A,B)
        For Each m As Member In _members.Members.Where(Function(m_) m_.IsBeam = True AndAlso HF2(m_).Z.Equals(storyZ.Id) AndAlso _grid.AxesY.FindIndex(Function(a) a.Id = m_.IDaxisY) >= 0).OrderBy(Function(m_) _grid.AxesX.FindIndex(Function(a) a.Id = m_.IDaxisX)).ThenBy(Function(m_) _grid.AxesY.FindIndex(Function(a) a.Id = m_.IDaxisY))
            Dim dyA = _grid.AxesY.FirstOrDefault(Function(a) a.Id = m.IDaxisY)
            Dim dyB = _grid.AxesY.FirstOrDefault(Function(a) a.Id = m.IJaxisY)
            Dim lenY = If(dyA IsNot Nothing AndAlso dyB IsNot Nothing, Math.Round(dyB.Coordinate - dyA.Coordinate), 0.0)
            Dim key = $"{m.B}|{m.H}|{lenY}"
            ' beamXMap and bxIdx carry over from the X loop, so numbering continues after the X
            ' beams, and a Y beam with the same B, H and rounded length as an X beam gets that X
            ' beam's D number.
            If Not beamXMap.ContainsKey(key) Then bxIdx += 1 : beamXMap(key) = bxIdx
            m.Name = $"D{storyNum}-{beamXMap(key)}"
        Next

        ' Đếm tuần tự — SanPhang: "S{tần}-{n}" (L8 × W8 + A,B)
        Dim slabMap As New Dictionary(Of String, Integer)
        Dim frIdx = 0
        Dim storyIdx2 = _grid.AxesZ.FindIndex(Function(a) a.Id = storyZ.Id)
        ' Slabs take their prefix from the storey above: the next Z axis's name with leading T
        ' removed, or M when storyZ is the last axis; if storyZ is not found, storyIdx2 is -1 and
        ' the first Z axis is used.
        Dim storyTopZ As String = If(storyIdx2 + 1 < _grid.AxesZ.Count, _grid.AxesZ(storyIdx2 + 1).Id, "Mái")
        Dim scTopZPrefix = If(storyTopZ = "Mái", "M", _grid.AxesZ.First(Function(a) a.Id = storyTopZ).Name.TrimStart("T"c))
        ' Only cells on this storey's Z axis are named, sorted by X axis index, then Y axis index,
        ' which decides which size gets number 1.
        For Each cell As SlabCell In _slabCells.Cells.Where(Function(c) c.IDaxisZ = storyZ.Id).OrderBy(Function(c) _grid.AxesX.FindIndex(Function(a) a.Id = c.IDaxisX)).ThenBy(Function(c) _grid.AxesY.FindIndex(Function(a) a.Id = c.IDaxisY))
            Dim gxIdx = _grid.AxesX.FindIndex(Function(a) a.Id = cell.IDaxisX)
            Dim gyIdx = _grid.AxesY.FindIndex(Function(a) a.Id = cell.IDaxisY)
            ' A cell whose X or Y axis is missing or is the last one has no next axis to span to,
            ' so it keeps its old name.
            If gxIdx < 0 OrElse gxIdx + 1 >= _grid.AxesX.Count Then Continue For
            If gyIdx < 0 OrElse gyIdx + 1 >= _grid.AxesY.Count Then Continue For
            ' Spans are rounded gaps to the next axis: X axes at 0 and 6000 with Y axes at 0 and
            ' 4500 give key 6000|4500, so every 6000 by 4500 cell on this storey shares one S
            ' number.
            Dim L8 As Double = Math.Round(_grid.AxesX(gxIdx + 1).Coordinate - _grid.AxesX(gxIdx).Coordinate)
            Dim W8 As Double = Math.Round(_grid.AxesY(gyIdx + 1).Coordinate - _grid.AxesY(gyIdx).Coordinate)
            Dim sk = $"{L8}|{W8}"
            If Not slabMap.ContainsKey(sk) Then frIdx += 1 : slabMap(sk) = frIdx
            cell.Name = $"S{scTopZPrefix}-{slabMap(sk)}"
        Next
    End Sub

    ''' <summary>
    ''' Shows every storey in the 3D view; _currentStoryId keeps its value, unlike with the 3D entry
    ''' of the plan menu.
    ''' </summary>
    Private Sub btnView3D_Click(sender As Object, e As RoutedEventArgs)
        If Not _webReady Then Return
        webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('3d',null)")
    End Sub

    ''' <summary>
    ''' storyId is either a Z axis Id or one of the ids __FOUNDATION__ and Mái; button labels change
    ''' even before the web view is ready, but script is only sent once _webReady is true.
    ''' </summary>
    Private Sub SetPlanView(storyId As String)
        _currentStoryId = storyId
        Select Case storyId
            Case "__FOUNDATION__"
                btn_ViewPlan.Content = "📐 Móng▾"
                btn_ApplyChanges.Content = "📋 Mặt bằng Móng"
                If _webReady Then webView3D.ExecuteScriptAsync("showOnlyStory('__FOUNDATION__');setView('foundation',null)")
            Case "Mái"
                btn_ViewPlan.Content = "📐 Mái▾"
                btn_ApplyChanges.Content = "📋 Áp dụng Mái cho..."
                If _webReady Then webView3D.ExecuteScriptAsync("showOnlyStory('Mái');setView('plan','Mái')")
            Case Else
                Dim sName = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = storyId)?.Name
                Dim sLabel = If(sName IsNot Nothing, sName, storyId)
                btn_ViewPlan.Content = $"📐 {sLabel}▾"
                btn_ApplyChanges.Content = $"📋 Áp dụng {sLabel} cho..."
                ' The id is inserted as is between single quotes in the script text.
                If _webReady Then webView3D.ExecuteScriptAsync($"showOnlyStory('{storyId}');setView('plan','{storyId}')")
        End Select
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on every click, so it reflects the current Z axes; its order is 3D, each
    ''' storey in grid order, Mái when any storey exists, then the foundation.
    ''' </summary>
    Private Sub btnViewPlan_Click(sender As Object, e As RoutedEventArgs)
        Dim cm As New ContextMenu()

        ' 1. 3D tổng thể
        Dim miAll As New MenuItem() With {.Header = "🧊 3D tổng thể"}
        ' Clearing _currentStoryId marks the 3D state: the apply handler then refuses to run, and
        ' the next and previous buttons find no index in their sequence.
        AddHandler miAll.Click, Sub(s2, e2)
                                    _currentStoryId = ""
                                    btn_ViewPlan.Content = "📐 Mặt bằng▾"
                                    If _webReady Then webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('3d',null)")
                                End Sub
        cm.Items.Add(miAll)
        cm.Items.Add(New Separator())

        ' 2. Mặt bằng từng tầng
        For Each storyZ As GridAxis In _grid.AxesZ
            Dim mi As New MenuItem() With {.Header = $"📐 Mặt bằng {storyZ.Name}"}
            ' Each pass of For Each has its own storyZ, so each item's handler opens its own
            ' storey.
            AddHandler mi.Click, Sub(s2, e2) SetPlanView(storyZ.Id)
            cm.Items.Add(mi)
        Next

        ' 3. Mặt bằng Mái (cuối dãy tầng)
        If _grid.AxesZ.Count > 0 Then
            Dim miMaiZ As New MenuItem() With {.Header = "📐 Mặt bằng Mái"}
            AddHandler miMaiZ.Click, Sub(s2, e2) SetPlanView("Mái")
            cm.Items.Add(miMaiZ)
        End If
        cm.Items.Add(New Separator())
        ' 4. Mặt bằng Móng (cuối cùng)
        Dim miFound As New MenuItem() With {.Header = "🏗 Mặt bằng Móng"}
        AddHandler miFound.Click, Sub(s2, e2) SetPlanView("__FOUNDATION__")
        cm.Items.Add(miFound)
        cm.PlacementTarget = btn_ViewPlan
        cm.IsOpen = True
    End Sub

    ''' <summary>
    ''' Xây dựng chuỗi story ID theo thứ tự: Móng → các tầng theo thứ tự lưới → Mái.
    ''' Dùng chung cho btnNextStory_Click và btnPrevStory_Click.
    ''' </summary>
    Private Function BuildStoryNavSequence() As List(Of String)
        ' With Z axes T1 and T2 the sequence is __FOUNDATION__, T1's Id, T2's Id, Mái; with no Z
        ' axes it holds only __FOUNDATION__.
        Dim seq As New List(Of String)
        seq.Add("__FOUNDATION__")
        For Each storyZ In _grid.AxesZ
            seq.Add(storyZ.Id)
        Next
        If _grid.AxesZ.Count > 0 Then seq.Add("Mái")
        Return seq
    End Function

    Private Sub btnNextStory_Click(sender As Object, e As RoutedEventArgs)
        Dim seq = BuildStoryNavSequence()
        If seq.Count = 0 Then Return
        Dim idx = seq.IndexOf(_currentStoryId)   ' -1 nếu đang ở 3D tổng thể
        ' From the 3D state (index -1) Next goes to the foundation; at the last entry it stays
        ' put, so pressing Next at Mái keeps Mái.
        Dim nextIdx = If(idx < 0, 0, Math.Min(idx + 1, seq.Count - 1))
        SetPlanView(seq(nextIdx))
    End Sub

    Private Sub btnPrevStory_Click(sender As Object, e As RoutedEventArgs)
        Dim seq = BuildStoryNavSequence()
        If seq.Count = 0 Then Return
        Dim idx = seq.IndexOf(_currentStoryId)   ' -1 nếu đang ở 3D tổng thể
        ' From the 3D state Prev jumps to the last entry, which is Mái when storeys exist; at the
        ' foundation it stays put.
        Dim prevIdx = If(idx < 0, seq.Count - 1, Math.Max(idx - 1, 0))
        SetPlanView(seq(prevIdx))
    End Sub
    Private Sub btnApplyChanges_Click(sender As Object, e As RoutedEventArgs)
        ' An empty id means no plan has been chosen yet or the 3D menu entry was picked last.
        If _currentStoryId = "" Then
            MessageBox.Show("Vui lòng chọn mặt bằng tầng nguồn trước (nút 📐 Mặt bằng▾).",
                            "Chưa chọn tầng", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        If _grid.AxesZ.Count = 0 Then
            MessageBox.Show("Chưa có tầng nào trong mô hình.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Tìm tên tầng nguồn (hoặc "Mái" nếu là mặt bằng mái)
        Dim sourceAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Id = _currentStoryId)
        ' For Mái or the foundation no Z axis matches, so the id itself is shown as the source
        ' name.
        Dim sourceName = If(sourceAxis IsNot Nothing, sourceAxis.Name, _currentStoryId)

        ' Xây dựng danh sách tick cho dialog
        Dim targets As New List(Of StoryCheckItem)()
        ' 1. Tất cả tầng khác (trừ tầng đang xem)
        For Each storyZ In _grid.AxesZ
            ' Targets are every storey except the source, plus Mái unless Mái is the source; with
            ' the foundation as source, all storeys and Mái are offered.
            If storyZ.Id <> _currentStoryId Then
                targets.Add(New StoryCheckItem() With {.Id = storyZ.Id, .Name = storyZ.Name, .IsSelected = False})
            End If
        Next
        ' 2. Mái (nếu không phải đang xem Mái)
        If _currentStoryId <> "Mái" Then
            targets.Add(New StoryCheckItem() With {.Id = "Mái", .Name = "Mái", .IsSelected = False})
        End If

        Dim dlg = New ApplyChangesDialog(sourceName, targets) With {.Owner = Me}
        ' Closing or cancelling the dialog, or ticking no target, leaves the model unchanged.
        If dlg.ShowDialog() <> True OrElse dlg.SelectedTargetIds.Count = 0 Then Return

        ' The dialog's three flags choose which kinds of members, columns, beams or slabs, are
        ' copied from the source to each ticked target.
        ApplyStoryChanges(_currentStoryId, dlg.SelectedTargetIds, dlg.CopyColumns, dlg.CopyBeams, dlg.CopySlabs)
    End Sub

#End Region


#Region "Declare"

#End Region

#Region "Slabs"
#End Region


#Region "Level - View"

#End Region

#Region "Controls"
#End Region

End Class
