Imports System.Windows
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits System.Windows.Window

    ' ------------------------------------------------------------------
    '  _currentSupport     : index of support being edited (0..Span_Num)
    '  _suppressEvents     : guard flag to prevent recursive event loops
    '                        when we programmatically set control values
    '  _barMaxQty          : lookup table; index = barCapacity
    ' ------------------------------------------------------------------

    ' ==================================================================
    '  SUPPORT  TAB
    ' ==================================================================

    'Return_Support_Info
    '   populate all controls on Tab_Support for _currentSupport
    Private Sub Return_Support_Info()
        ' With no spans, the controls keep whatever they showed before.
        If Span_Num = 0 Then Exit Sub
        _suppressEvents = True
        Dim idx As Integer = _currentSupport
        ' Display support index
        lblCurrentSupport.Text = idx.ToString()
        ' Section type: section types start from 1; dropdown index 0 = leftmost item
        Dim sType As Integer = Math.Max(1, Support_List(idx).A_Type)
        cboSUP_Type.SelectedIndex = sType - 1
        ' Width B
        txtSUP_Cx.Text = Support_List(idx).B_Section.A_B.ToString()
        ' Dx: the stored value is displayed as is
        Dim dxVal As Decimal = Support_List(idx).B_Section.C_Dx
        txtSUP_Dx.Text = dxVal.ToString()
        ' Height H
        txtSUP_H.Text = Support_List(idx).B_Section.B_H.ToString()
        ' Typical stirrup
        chkSUP_HasTypical.IsChecked = Support_List(idx).D_Has_Stirrup_Typical
        txtSUP_Stirrup_Num.Text = Support_List(idx).E_Stirrup_Typical_Num.ToString()
        ' Axis label
        txtSUP_Axis_Label.Text = Support_List(idx).C_Axis_Label.A_Axis_Label
        _suppressEvents = False
    End Sub

    'cboSUP_Type_SelectedIndexChanged
    '   set A_Type for current support → redraw canvas
    Private Sub cboSUP_Type_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Events raised while a file is loading do not write back into Support_List.
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        If cboSUP_Type.SelectedIndex < 0 Then Exit Sub
        Support_List(_currentSupport).A_Type = cboSUP_Type.SelectedIndex + 1
        Draw_Model_Canvas()
    End Sub

    'txtSUP_Cx_TextChanged : update B_Section.A_B (width B) → redraw
    'txtSUP_Dx_TextChanged : update B_Section.C_Dx only
    '   Does NOT write back to A_B, does NOT redraw
    'txtSUP_H_TextChanged  : update B_Section.B_H → redraw

    Private Sub txtSUP_Cx_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Dim val As Decimal
        If Decimal.TryParse(txtSUP_Cx.Text.Trim(), val) Then
            Support_List(_currentSupport).B_Section.A_B = val
            ' Dx = B/2, auto-fixed, update control without triggering Dx event
            Support_List(_currentSupport).B_Section.C_Dx = val / 2D
            ' The guard keeps txtSUP_Dx_TextChanged from running while Dx is written from code.
            _suppressEvents = True
            txtSUP_Dx.Text = (val / 2D).ToString()
            _suppressEvents = False
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub txtSUP_Dx_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Dim val As Decimal
        If Decimal.TryParse(txtSUP_Dx.Text.Trim(), val) Then
            ' Only update C_Dx
            ' Does not write back to A_B, does not redraw
            Support_List(_currentSupport).B_Section.C_Dx = val
        End If
    End Sub

    Private Sub txtSUP_H_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Dim val As Decimal
        If Decimal.TryParse(txtSUP_H.Text.Trim(), val) Then
            Support_List(_currentSupport).B_Section.B_H = val
            Draw_Model_Canvas()
        End If
    End Sub

    'chkSUP_HasTypical_CheckedChanged : update D_Has_Stirrup_Typical + stirrup count
    Private Sub chkSUP_HasTypical_CheckedChanged(sender As Object, e As Windows.RoutedEventArgs)
        If _suppressEvents Then Exit Sub
        Support_List(_currentSupport).D_Has_Stirrup_Typical = chkSUP_HasTypical.IsChecked.Value
        Dim nVal As Integer = 0
        Integer.TryParse(txtSUP_Stirrup_Num.Text.Trim(), nVal)
        Support_List(_currentSupport).E_Stirrup_Typical_Num = nVal
    End Sub

    'txtSUP_Axis_Label_TextChanged : update C_Axis_Label.A_Axis_Label by text only, do not trigger canvas
    Private Sub txtSUP_Axis_Label_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Support_List(_currentSupport).C_Axis_Label.A_Axis_Label = txtSUP_Axis_Label.Text.Trim()
        ' Editing the label also enables it, even when the text is empty.
        Support_List(_currentSupport).C_Axis_Label.B_Enable = True
    End Sub

    'butSUP_ApplyToAfter_Click : copy current support section → rightward supports
    Private Sub butSUP_ApplyToAfter_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim src As Integer = _currentSupport
        ' The loop starts at the source support itself and runs to the last support. Only type and
        ' section are copied; stirrups and axis labels stay as they are.
        For j As Integer = src To Span_Num
            Support_List(j).A_Type = Support_List(src).A_Type
            Support_List(j).B_Section.A_B = Support_List(src).B_Section.A_B
            Support_List(j).B_Section.B_H = Support_List(src).B_Section.B_H
            Support_List(j).B_Section.C_Dx = Support_List(src).B_Section.C_Dx
        Next
        Draw_Model_Canvas()
    End Sub

    'butSUP_AutoLabel_Click : auto-assign A, B, ... for all supports
    Private Sub butSUP_AutoLabel_Click(sender As Object, e As Windows.RoutedEventArgs)
        For i As Integer = 0 To Span_Num
            ' Support 0 gets "A", support 1 gets "B", and so on.
            Support_List(i).C_Axis_Label.A_Axis_Label = Chr(65 + i)
            Support_List(i).C_Axis_Label.B_Enable = True
        Next
        ' Redisplay the current support.
        Return_Support_Info()
    End Sub

    ' ==================================================================
    '  MBB  TAB — Main Bottom Bars (Cốt thép chịu lực đáy)
    ' ==================================================================

    'ReList_MBB_All
    '   rebuild SNode / ENode lists 0...Span_Num, set default SNode=0, ENode=Span_Num
    '   then refresh Quantity and Bar
    Private Sub ReList_MBB_All()
        ' Setting ItemsSource and SelectedIndex raises SelectionChanged. Without the guard those
        ' handlers would redraw or recompute mid-rebuild.
        _suppressEvents = True
        ' List positions equal support numbers, so SelectedIndex is used directly as the node
        ' index elsewhere.
        Dim items = Enumerable.Range(0, Span_Num + 1).Select(Function(i) $"Gối {i}").ToList()
        cboMBB_SNode.ItemsSource = items
        cboMBB_SNode.SelectedIndex = 0
        cboMBB_ENode.ItemsSource = items
        ' The default range spans the whole beam.
        cboMBB_ENode.SelectedIndex = Span_Num
        _suppressEvents = False
        ReList_MBB_Quantity_Only()
        ReList_MBB_Bar()
    End Sub

    'ReList_MBB_Quantity_Only
    '   rebuild Quantity based only on SNode/ENode span capacity
    '   cap = min capacity of all spans within chosen range
    '   SNode/ENode lists are not touched
    Private Sub ReList_MBB_Quantity_Only()
        Dim sNd As Integer = cboMBB_SNode.SelectedIndex
        Dim [eNd] As Integer = cboMBB_ENode.SelectedIndex
        If sNd < 0 OrElse [eNd] <= sNd Then Exit Sub
        ' cap: minimum capacity of all spans within [sNd, eNd)
        Dim minCap As Integer = Enumerable.Range(sNd + 1, [eNd] - sNd).Select(Function(j) Span_List(j).E_BarCapacity_ID).DefaultIfEmpty(1).Min()
        ' Clamp to fit _barMaxQty array
        Dim idx As Integer = Math.Max(1, Math.Min(minCap, _barMaxQty.Length - 1))
        ' cntMax: maximum bar count for that capacity
        Dim cntMax As Integer = _barMaxQty(idx)
        ' The guard keeps the Quantity combo's own selection events quiet while its list is
        ' swapped.
        _suppressEvents = True
        ' Read the quantity currently in the combo BEFORE ItemsSource is cleared
        Dim curVal As Integer = 2
        ' Without a current selection the default 2 is restored, clamped to the list. A previous 5
        ' with cntMax 3 becomes index 2, shown as "3". With cntMax 1 the index is 0.
        If cboMBB_Quantity.SelectedItem IsNot Nothing Then Integer.TryParse(cboMBB_Quantity.SelectedItem.ToString(), curVal)
        cboMBB_Quantity.ItemsSource = Enumerable.Range(1, cntMax).Select(Function(i) i.ToString()).ToList()
        ' Restore as close to the old value as possible (constrained by lower bound 1)
        cboMBB_Quantity.SelectedIndex = Math.Min(Math.Max(0, curVal - 1), cntMax - 1)
        _suppressEvents = False
    End Sub

    'ReList_MBB_Bar
    '   refresh listbox lstMBB_Bar
    Private Sub ReList_MBB_Bar()
        lstMBB_Bar.ItemsSource = Nothing
        ' Bar lists are 1-based, hence Range(1, count). A count of 0 shows an empty list.
        lstMBB_Bar.ItemsSource = Enumerable.Range(1, Bar_Main_Bottom_Num).Select(Function(i) $"{Bar_Main_Bottom_List(i).A_Label,2}. Φ{Bar_Main_Bottom_List(i).B_Fi}×{Bar_Main_Bottom_List(i).C_Quantity}  [{Bar_Main_Bottom_List(i).D_SNode}→{Bar_Main_Bottom_List(i).E_ENode}]").ToList()
    End Sub

    'cboMBB_SNode_SelectedIndexChanged → redraw only
    Private Sub cboMBB_SNode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    'cboMBB_ENode_SelectedIndexChanged → redraw only
    Private Sub cboMBB_ENode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents Then Exit Sub
        ' A cleared ENode selection does not redraw.
        If cboMBB_ENode.SelectedIndex < 0 Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    'lstMBB_Bar_SelectedIndexChanged
    '   set child control values to match the selected MBB bar
    Private Sub lstMBB_Bar_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim idx As Integer = lstMBB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub
        Dim i As Integer = idx + 1  ' Bar_Main_Bottom_List is 1-based
        ' The guard stops the combo handlers below from redrawing once per control; a single
        ' redraw follows at the end.
        _suppressEvents = True
        SelectComboByValue(cboMBB_Fi, Bar_Main_Bottom_List(i).B_Fi.ToString())
        Dim sNd As Integer = Bar_Main_Bottom_List(i).D_SNode
        Dim [eNd] As Integer = Bar_Main_Bottom_List(i).E_ENode
        ' Stored node numbers double as list positions.
        cboMBB_SNode.SelectedIndex = sNd
        cboMBB_ENode.SelectedIndex = [eNd]
        ' Set Quantity after Fi / SNode / ENode have been set
        Dim q As Integer = Bar_Main_Bottom_List(i).C_Quantity
        ' The Quantity list is not rebuilt here, so it still reflects the range selected before. A
        ' stored quantity beyond that list keeps the previous selection.
        If (q - 1) >= 0 AndAlso (q - 1) < cboMBB_Quantity.Items.Count Then cboMBB_Quantity.SelectedIndex = q - 1
        _suppressEvents = False
        Draw_Model_Canvas()
    End Sub

    'butMBB_Add_Click : add bar to Bar_Main_Bottom_List
    Private Sub butMBB_Add_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' No more than 49 bottom main bars are stored, in slots 1 through 49.
        If Bar_Main_Bottom_Num >= 49 OrElse cboMBB_Fi.SelectedIndex < 0 Then Exit Sub
        ' Fi items must convert to Integer.
        Dim fi As Integer = CInt(cboMBB_Fi.SelectedItem)
        Dim sNd As Integer = cboMBB_SNode.SelectedIndex
        Dim [eNd] As Integer = cboMBB_ENode.SelectedIndex
        If [eNd] <= sNd Then
            MessageBox.Show("Gối cuối phải lớn hơn gối đầu.", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        ' --- Check for conflict with existing MBB bars on shared spans ---
        For j As Integer = 1 To Bar_Main_Bottom_Num
            Dim bar = Bar_Main_Bottom_List(j)
            ' Two support ranges share a span exactly when each starts before the other ends. Bars
            ' that only touch at one support do not conflict: an existing 0→2 bar and a new 2→4
            ' bar pass the test.
            If bar.D_SNode < [eNd] AndAlso bar.E_ENode > sNd Then
                MessageBox.Show(
                    $"Nhịp {sNd + 1}→{[eNd]} đã có thép chính đáy (Φ{bar.B_Fi}×{bar.C_Quantity}). " &
                    "Xóa hoặc điều chỉnh nhịp trước khi thêm.",
                    "Trùng thép đáy", MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
        Next

        Dim qty As Integer = 1
        If Not Integer.TryParse(cboMBB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
        Bar_Main_Bottom_Num += 1
        Bar_Main_Bottom_List(Bar_Main_Bottom_Num).A_Label = Bar_Main_Bottom_Num
        Bar_Main_Bottom_List(Bar_Main_Bottom_Num).B_Fi = fi
        Bar_Main_Bottom_List(Bar_Main_Bottom_Num).C_Quantity = qty
        Bar_Main_Bottom_List(Bar_Main_Bottom_Num).D_SNode = sNd
        Bar_Main_Bottom_List(Bar_Main_Bottom_Num).E_ENode = [eNd]
        ReList_MBB_Bar()
        ' Selecting the new row runs lstMBB_Bar_SelectedIndexChanged, which reloads the controls
        ' from the bar just stored.
        lstMBB_Bar.SelectedIndex = Bar_Main_Bottom_Num - 1
        Draw_Model_Canvas()

        ' Auto-advance range to [eNd, eNd+1] for next bar,
        ' so user continues working from current cursor position
        Dim nNext As Integer = Math.Min([eNd] + 1, Span_Num)
        If nNext > [eNd] Then
            _suppressEvents = True
            cboMBB_SNode.SelectedIndex = [eNd]       ' eNd < Span_Num guaranteed by outer If
            cboMBB_ENode.SelectedIndex = nNext
            _suppressEvents = False
            Draw_Model_Canvas()
        End If
    End Sub

    'butMBB_AddReActive_Click : reload MBB lists (SNode/ENode reset to full range)
    Private Sub butMBB_AddReActive_Click(sender As Object, e As Windows.RoutedEventArgs)
        ReList_MBB_All()
    End Sub

    'butMBB_Mod_Click : modify selected MBB bar
    Private Sub butMBB_Mod_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim idx As Integer = lstMBB_Bar.SelectedIndex
        If idx < 0 OrElse cboMBB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim i As Integer = idx + 1
        Dim sNd As Integer = cboMBB_SNode.SelectedIndex
        Dim [eNd] As Integer = cboMBB_ENode.SelectedIndex
        If [eNd] <= sNd Then
            MessageBox.Show("Gối cuối phải lớn hơn gối đầu.", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        For j As Integer = 1 To Bar_Main_Bottom_Num
            If j = i Then Continue For
            Dim bar = Bar_Main_Bottom_List(j)
            If bar.D_SNode < [eNd] AndAlso bar.E_ENode > sNd Then
                MessageBox.Show(
                    $"Nhịp {sNd + 1}→{[eNd]} đã có thép chính đáy (Φ{bar.B_Fi}×{bar.C_Quantity}). " &
                    "Xóa hoặc điều chỉnh nhịp trước khi sửa.",
                    "Trùng thép đáy", MessageBoxButton.OK, MessageBoxImage.Warning)
                Exit Sub
            End If
        Next
        Bar_Main_Bottom_List(i).B_Fi = CInt(cboMBB_Fi.SelectedItem)
        Bar_Main_Bottom_List(i).D_SNode = sNd
        Bar_Main_Bottom_List(i).E_ENode = [eNd]
        Dim qty As Integer = 1
        If Not Integer.TryParse(cboMBB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
        Bar_Main_Bottom_List(i).C_Quantity = qty
        ReList_MBB_Bar()
        lstMBB_Bar.SelectedIndex = idx
        Draw_Model_Canvas()
    End Sub

    'butMBB_Del_Click : delete selected bar from Bar_Main_Bottom_List → full reload
    Private Sub butMBB_Del_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim idx As Integer = lstMBB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub
        Dim i As Integer = idx + 1
        ' Later bars move down one slot and are relabeled so that A_Label equals the slot.
        ' Deleting bar 2 of 4 turns old bars 3 and 4 into 2 and 3.
        For j As Integer = i To Bar_Main_Bottom_Num - 1
            Bar_Main_Bottom_List(j) = Bar_Main_Bottom_List(j + 1)
            Bar_Main_Bottom_List(j).A_Label = j
        Next
        Bar_Main_Bottom_Num -= 1
        ReList_MBB_Bar()
        ' The range also resets to the full 0→Span_Num and the quantity cap is recomputed.
        ReList_MBB_All()
        Draw_Model_Canvas()
    End Sub

    'butMBB_Clear_Click : remove all bottom main bars
    Private Sub butMBB_Clear_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Only the count is reset. Display and lookups loop up to Bar_Main_Bottom_Num, so stale
        ' entries are ignored.
        Bar_Main_Bottom_Num = 0
        ReList_MBB_Bar()
        Draw_Model_Canvas()
    End Sub

    ' ==================================================================
    '  Shared Span Capacity helpers — used by ABB/ATB Quantity calculation
    '   GetSpanCapacity : max number of bars per span (from Span_List.E_BarCapacity_ID)
    '   GetMBBQtyOnSpan : quantity of the MBB bar covering a span
    '   GetMTBQtyOnSpan : same for MTB
    ' ==================================================================

    Private Function GetSpanCapacity(spanIdx As Integer) As Integer
        ' Indices outside 1..Span_Num return 3 and do not index Span_List.
        If spanIdx < 1 OrElse spanIdx > Span_Num Then Return 3
        Dim capIdx As Integer = Math.Max(1, Math.Min(Span_List(spanIdx).E_BarCapacity_ID, _barMaxQty.Length - 1))
        Return _barMaxQty(capIdx)
    End Function

    Private Function GetMBBQtyOnSpan(spanIdx As Integer) As Integer
        For j As Integer = 1 To Bar_Main_Bottom_Num
            With Bar_Main_Bottom_List(j)
                ' Span k lies between supports k-1 and k, so a bar covers span k when SNode < k <=
                ' ENode. A bar 1→3 covers spans 2 and 3. The first matching bar wins.
                If .D_SNode < spanIdx AndAlso .E_ENode >= spanIdx Then Return .C_Quantity
            End With
        Next
        Return 0
    End Function

    Private Function GetMTBQtyOnSpan(spanIdx As Integer) As Integer
        For j As Integer = 1 To Bar_Main_Top_Num
            With Bar_Main_Top_List(j)
                If .D_SNode < spanIdx AndAlso .E_ENode >= spanIdx Then Return .C_Quantity
            End With
        Next
        Return 0
    End Function

    ' ==================================================================
    '  ABB  TAB — Additional Bottom Bars (Cốt thép phụ đáy)
    ' ==================================================================

    'ReList_ABB_Quantity_Only
    '   Only recalculate Quantity based on currently selected Loc / SNode / ENode
    '   Does not modify SNode/ENode lists
    '
    '     Loc=1 → min over spans of (capacity - existing MBB), at least 1
    '     other Loc → 20
    Private Sub ReList_ABB_Quantity_Only()
        Dim sNd As Integer = cboABB_SNode.SelectedIndex
        Dim [eNd] As Integer = cboABB_ENode.SelectedIndex
        ' With no Loc selected this gives 0, which takes the default cap of 20.
        Dim loc As Integer = cboABB_Loc.SelectedIndex + 1
        Dim cntMax As Integer = 20
        ' Loc=1: cap = SpanCapacity - MBB_on_span, conservative min over all spans
        If loc = 1 AndAlso sNd >= 0 AndAlso [eNd] > sNd Then
            Dim minCap As Integer = Integer.MaxValue
            For j As Integer = sNd + 1 To [eNd]
                ' A span already full of main bars gives 0, never a negative value. With capacity
                ' 4 and 3 main bars the room is 1. With rooms of 2 and 1 the cap is 1.
                Dim cap As Integer = Math.Max(0, GetSpanCapacity(j) - GetMBBQtyOnSpan(j))
                If cap < minCap Then minCap = cap
            Next
            Select Case minCap
                ' At least one quantity is always offered. Enumerable.Range(1, 0) would leave the
                ' combo empty, and SelectedIndex would become -1.
                Case Integer.MaxValue, 0
                    cntMax = 1
                Case Else
                    cntMax = minCap
            End Select
        End If
        _suppressEvents = True
        ' The default 1 selects the first item when nothing was selected before.
        Dim curVal As Integer = 1
        If cboABB_Quantity.SelectedItem IsNot Nothing Then Integer.TryParse(cboABB_Quantity.SelectedItem.ToString(), curVal)
        cboABB_Quantity.ItemsSource = Enumerable.Range(1, cntMax).Select(Function(i) i.ToString()).ToList()
        cboABB_Quantity.SelectedIndex = Math.Min(Math.Max(0, curVal - 1), cntMax - 1)
        _suppressEvents = False
    End Sub

    'ReList_ATB_Quantity_Only
    '     Loc=1 → min over spans of (capacity - existing MTB), at least 1
    '     other Loc → 20
    Private Sub ReList_ATB_Quantity_Only()
        Dim sNd As Integer = cboATB_SNode.SelectedIndex
        Dim [eNd] As Integer = cboATB_ENode.SelectedIndex
        Dim loc As Integer = cboATB_Loc.SelectedIndex + 1
        Dim cntMax As Integer = 20
        ' Loc=1: cap = SpanCapacity - MTB_on_span
        If loc = 1 AndAlso sNd >= 0 AndAlso [eNd] > sNd Then
            Dim minCap As Integer = Integer.MaxValue
            For j As Integer = sNd + 1 To [eNd]
                Dim cap As Integer = Math.Max(0, GetSpanCapacity(j) - GetMTBQtyOnSpan(j))
                If cap < minCap Then minCap = cap
            Next
            Select Case minCap
                Case Integer.MaxValue, 0
                    cntMax = 1
                Case Else
                    cntMax = minCap
            End Select
        End If
        _suppressEvents = True
        Dim curVal As Integer = 1
        If cboATB_Quantity.SelectedItem IsNot Nothing Then Integer.TryParse(cboATB_Quantity.SelectedItem.ToString(), curVal)
        cboATB_Quantity.ItemsSource = Enumerable.Range(1, cntMax).Select(Function(i) i.ToString()).ToList()
        cboATB_Quantity.SelectedIndex = Math.Min(Math.Max(0, curVal - 1), cntMax - 1)
        _suppressEvents = False
    End Sub

    'ReList_ABB_All
    '   rebuild SNode / ENode lists 0...Span_Num, calculate available Quantity and refresh Bar
    '   default SNode=0, ENode=min(1, Span_Num)
    Private Sub ReList_ABB_All()
        _suppressEvents = True
        Dim items = Enumerable.Range(0, Span_Num + 1).Select(Function(i) $"Gối {i}").ToList()
        cboABB_SNode.ItemsSource = items
        cboABB_SNode.SelectedIndex = 0
        cboABB_ENode.ItemsSource = items
        ' The default range is the first span. With a single support both ends select support 0.
        cboABB_ENode.SelectedIndex = If(items.Count > 1, 1, 0)
        _suppressEvents = False
        ReList_ABB_Quantity_Only()
        ReList_ABB_Bar()
    End Sub

    'ReList_ABB_Bar
    '   refresh listbox lstABB_Bar, including SNode and ENode
    Private Sub ReList_ABB_Bar()
        lstABB_Bar.ItemsSource = Nothing
        lstABB_Bar.ItemsSource = Enumerable.Range(1, Bar_Add_Bottom_Num).Select(Function(i) $"{Bar_Add_Bottom_List(i).A_Label,2}. Φ{Bar_Add_Bottom_List(i).B_Fi}×{Bar_Add_Bottom_List(i).C_Quantity} L{Bar_Add_Bottom_List(i).D_Loc} [{Bar_Add_Bottom_List(i).E_SNode}({Bar_Add_Bottom_List(i).F_SType})→{Bar_Add_Bottom_List(i).G_ENode}({Bar_Add_Bottom_List(i).H_EType})]").ToList()
    End Sub

    'cboABB_SNode_SelectedIndexChanged → only recalculate Quantity cap, do not reset SNode selection
    Private Sub cboABB_SNode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        ReList_ABB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    'cboABB_ENode_SelectedIndexChanged → only recalculate Quantity cap
    Private Sub cboABB_ENode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        ReList_ABB_Quantity_Only()      ' recalculate cap based on new ENode/SNode
        Draw_Model_Canvas()
    End Sub

    'cboABB_SType_SelectedIndexChanged → redraw only
    Private Sub cboABB_SType_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    'cboABB_EType_SelectedIndexChanged → redraw only
    Private Sub cboABB_EType_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    'cboABB_Loc_SelectedIndexChanged → only recalculate Quantity cap, SNode/ENode lists are constant
    Private Sub cboABB_Loc_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        ReList_ABB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    'lstABB_Bar_SelectedIndexChanged
    '   set child control values to match the selected ABB bar
    Private Sub lstABB_Bar_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim idx As Integer = lstABB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub
        Dim i As Integer = idx + 1  ' Bar_Add_Bottom_List is 1-based
        _suppressEvents = True
        SelectComboByValue(cboABB_Fi, Bar_Add_Bottom_List(i).B_Fi.ToString())
        ' Loc: dropdown index = D_Loc - 1
        Dim locIdx As Integer = Math.Max(0, Bar_Add_Bottom_List(i).D_Loc - 1)
        If locIdx < cboABB_Loc.Items.Count Then cboABB_Loc.SelectedIndex = locIdx
        ' SNode/ENode show gối index (0...Span_Num), set directly
        Dim sNdVal As Integer = Bar_Add_Bottom_List(i).E_SNode
        Dim sTypeIdx As Integer = Math.Max(0, Bar_Add_Bottom_List(i).F_SType - 1)
        Dim eNdVal As Integer = Bar_Add_Bottom_List(i).G_ENode
        Dim eTypeIdx As Integer = Math.Max(0, Bar_Add_Bottom_List(i).H_EType - 1)
        ' Out-of-range stored values leave the current selection unchanged instead of setting an
        ' invalid index.
        If sNdVal >= 0 AndAlso sNdVal < cboABB_SNode.Items.Count Then cboABB_SNode.SelectedIndex = sNdVal
        If sTypeIdx < cboABB_SType.Items.Count Then cboABB_SType.SelectedIndex = sTypeIdx
        If eNdVal >= 0 AndAlso eNdVal < cboABB_ENode.Items.Count Then cboABB_ENode.SelectedIndex = eNdVal
        If eTypeIdx < cboABB_EType.Items.Count Then cboABB_EType.SelectedIndex = eTypeIdx
        ' A stored quantity of 0 or less maps to the first item.
        Dim qty As Integer = Math.Max(0, Bar_Add_Bottom_List(i).C_Quantity - 1)
        If qty < cboABB_Quantity.Items.Count Then cboABB_Quantity.SelectedIndex = qty

        _suppressEvents = False
        Draw_Model_Canvas()
    End Sub

End Class
End Namespace
