' Edits three sets of beam reinforcement records: extra bottom bars (ABB), main top bars (MTB) and
' extra top bars (ATB). Each set is a 1-based array with its own count, so list row idx maps to
' record idx + 1. Selecting a list row copies that record into the combo boxes. The Add, Mod, Del
' and Clear buttons change the arrays, rebuild the list text and redraw the canvas. The shared
' _suppressEvents flag is raised around code-driven combo changes so that their SelectionChanged
' handlers return early instead of redrawing or rebuilding. Deleting a main top bar, or changing
' its quantity, also removes the first-layer extra top bars that lie inside its span.
Imports vallavan.CONSTANTS
Imports vallavan.FORM_CONTROL
Imports System.Windows
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits System.Windows.Window

#Region "Thép BỔ SUNG DƯỚI (ABB) + Thép CHÍNH TRÊN (MTB) + Thép BỔ SUNG TRÊN (ATB)"

    ' Cờ phòng sự kiện cascade recursion trong tab 3

    ' ========== THÉP BỔ SUNG DƯỚI (ABB) - PHẢI LUÔN BẮT ĐẦU/KẾT THÚC TẠI GỐI ==========

    Private Sub lstABB_Bar_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        ' No selection (-1, for example right after the list is rebuilt) leaves the combos
        ' untouched.
        Dim idx As Integer = lstABB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub
        Dim i As Integer = idx + 1

        ' With the flag raised, the combo handlers fired by the assignments below skip their own
        ' work, and a single redraw runs at the end.
        _suppressEvents = True

        SelectComboByValue(cboABB_Fi, Bar_Add_Bottom_List(i).B_Fi.ToString)

        ' D_Loc: 1-based → index = D_Loc - 1
        Dim locRow As Integer = Math.Max(0, Bar_Add_Bottom_List(i).D_Loc - 1)
        ' Layer is stored 1-based, so D_Loc = 2 selects row 1, and Math.Max turns 0 or a negative
        ' value into row 0; a row past the item count leaves the combo on its previous value.
        If locRow < cboABB_Loc.Items.Count Then cboABB_Loc.SelectedIndex = locRow
        ' SNode: 0-based trong data model, combo dùng cùng index (Gối 0..N)
        Dim sNodeRow As Integer = Bar_Add_Bottom_List(i).E_SNode   ' 0-based, index trùng trực tiếp
        ' SType: 1-based (1 hoặc 3) → index = F_SType - 1
        Dim sTypeRow As Integer = Math.Max(0, Bar_Add_Bottom_List(i).F_SType - 1)
        ' ENode: 0-based → index trùng trực tiếp
        Dim eNodeRow As Integer = Bar_Add_Bottom_List(i).G_ENode   ' 0-based
        ' EType: 1-based (2 hoặc 3) → index = H_EType - 1
        Dim eTypeRow As Integer = Math.Max(0, Bar_Add_Bottom_List(i).H_EType - 1)

        ' Node values are used directly as combo indices; a node outside the current "Gối 0..N"
        ' items keeps the earlier selection.
        If sNodeRow >= 0 AndAlso sNodeRow < cboABB_SNode.Items.Count Then cboABB_SNode.SelectedIndex = sNodeRow
        If sTypeRow < cboABB_SType.Items.Count Then cboABB_SType.SelectedIndex = sTypeRow
        If eNodeRow >= 0 AndAlso eNodeRow < cboABB_ENode.Items.Count Then cboABB_ENode.SelectedIndex = eNodeRow
        If eTypeRow < cboABB_EType.Items.Count Then cboABB_EType.SelectedIndex = eTypeRow

        ' Quantity: List(1-4) → index = C_Quantity - 1
        Dim qtyRow As Integer = Math.Max(0, Bar_Add_Bottom_List(i).C_Quantity - 1)
        ' Quantity 3 selects row 2, which assumes the combo lists 1, 2, 3… in order.
        If qtyRow < cboABB_Quantity.Items.Count Then cboABB_Quantity.SelectedIndex = qtyRow

        _suppressEvents = False
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Reads the combos, blocks an overlap in the same layer, then appends one record, or two
    ''' records when the bar is split at the start support.
    ''' </summary>
    Private Sub butABB_Add_Click(sender As Object, e As RoutedEventArgs)

        If Bar_Add_Bottom_Num >= 49 Then Exit Sub
        ' A diameter must be chosen, because CInt converts the selected item directly.
        If cboABB_Fi.SelectedIndex < 0 Then Exit Sub

        Dim fi_value As Integer = CInt(cboABB_Fi.SelectedItem)
        ' The 0-based combo index becomes a 1-based layer, so no selection (-1) gives 0.
        Dim loc_value As Integer = cboABB_Loc.SelectedIndex + 1      ' 1-based từ index 0-based
        ' Math.Max maps no selection (-1) to node 0, which is also the index used into
        ' Support_List below.
        Dim sNode_value As Integer = Math.Max(0, cboABB_SNode.SelectedIndex)      ' 0-based, index trùng trực tiếp
        Dim sType_value As Integer = cboABB_SType.SelectedIndex + 1  ' 1-based từ index 0-based
        Dim eNode_value As Integer = Math.Max(0, cboABB_ENode.SelectedIndex)      ' 0-based, index trùng trực tiếp
        Dim eType_value As Integer = cboABB_EType.SelectedIndex + 1  ' 1-based từ index 0-based
        Dim q_value As Integer = 1
        ' If the parse fails, including when nothing is selected, q_value falls back to 1.
        If Not Integer.TryParse(cboABB_Quantity.SelectedItem?.ToString, q_value) Then q_value = 1

        Dim fi_dec As Decimal, as_dec As Decimal

        ' GUARD: dedup — block if same Loc layer already covers the newly added span
        For bk = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(bk)
                ' Overlap is tested on open intervals, so spans that only share a support are
                ' allowed: an existing 0→2 with a new 2→3 passes (2 > 2 is false), while an
                ' existing 1→3 with a new 2→4 is blocked.
                If .D_Loc = loc_value AndAlso
                   .E_SNode < eNode_value AndAlso
                   .G_ENode > sNode_value Then
                    ' The span number shown is sNode + 1, so span 1 runs from Gối 0 to Gối 1.
                    MessageBox.Show($"Nhịp {sNode_value + 1}→{eNode_value} đã có thép bổ sung đáy lớp {loc_value} (Φ{.B_Fi}×{.C_Quantity}). Xóa hoặc điều chỉnh nhịp trước khi thêm.", "Trùng thép bổ sung đáy", MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If
            End With
        Next

        fi_dec = CDec(fi_value)
        ' The section value is taken from the start support's record, with the start node as the
        ' index.
        as_dec = Support_List(sNode_value).B_Section.A_B

        ' The split applies only past the first support, over a span of positive length, and when
        ' the section value exceeds 2 × SYS_Bar_Ao1 × diameter. For Φ20 the threshold is 40 ×
        ' SYS_Bar_Ao1. Both resulting records share the nodes, layer, diameter and quantity.
        If sNode_value > 0 AndAlso eNode_value > sNode_value AndAlso as_dec > (2 * SYS_Bar_Ao1 * fi_dec) Then 'thép bổ sung lắp giáp mối cột
            'Thêm thép bổ sung bắt đầu tại Gối sNode → Ô H_EType = 2
            Bar_Add_Bottom_Num += 1
            ' The first piece keeps the chosen start type, and its end type is forced to 2.
            With Bar_Add_Bottom_List(Bar_Add_Bottom_Num)
                .A_Label = Bar_Add_Bottom_Num
                .B_Fi = fi_value
                .C_Quantity = q_value
                .D_Loc = loc_value
                .E_SNode = sNode_value
                .F_SType = sType_value
                .G_ENode = eNode_value
                .H_EType = 2
            End With
            'Thêm thép bổ sung kết thúc tại gối eNode → Ô F_SType = 3
            Bar_Add_Bottom_Num += 1
            ' The second piece has its start type forced to 3 and keeps the chosen end type.
            With Bar_Add_Bottom_List(Bar_Add_Bottom_Num)
                .A_Label = Bar_Add_Bottom_Num
                .B_Fi = fi_value
                .C_Quantity = q_value
                .D_Loc = loc_value
                .E_SNode = sNode_value
                .F_SType = 3
                .G_ENode = eNode_value
                .H_EType = eType_value
            End With
        Else
            ' Without a split, one record stores the chosen types as they are.
            Bar_Add_Bottom_Num += 1
            With Bar_Add_Bottom_List(Bar_Add_Bottom_Num)
                .A_Label = Bar_Add_Bottom_Num
                .B_Fi = fi_value
                .C_Quantity = q_value
                .D_Loc = loc_value
                .E_SNode = sNode_value
                .F_SType = sType_value
                .G_ENode = eNode_value
                .H_EType = eType_value
            End With
        End If
        ReList_ABB_Bar()
        Draw_Model_Canvas()

        ' Tự động chuyển sang nhịp tiếp theo sau khi thêm
        Dim nextEnd As Integer = Math.Min(eNode_value + 1, Span_Num)
        ' Moves the node combos one span forward. With Span_Num = 4 and eNode = 2 they become 2→3.
        ' With eNode = 4, Math.Min gives 4, so nothing moves.
        If nextEnd > eNode_value Then
            ' Suppressed so the node handlers do not run; the quantity list is rebuilt explicitly
            ' afterwards instead.
            _suppressEvents = True
            cboABB_SNode.SelectedIndex = eNode_value
            cboABB_ENode.SelectedIndex = nextEnd
            _suppressEvents = False
            ReList_ABB_Quantity_Only()
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub butABB_AddReActive_Click(sender As Object, e As RoutedEventArgs)
        ReList_ABB_All()
    End Sub

    ''' <summary>
    ''' Overwrites the selected record from the combos, without the overlap guard or the support
    ''' split that Add applies. Node indices are stored raw, with no Math.Max.
    ''' </summary>
    Private Sub butABB_Mod_Click(sender As Object, e As RoutedEventArgs)
        Dim idx As Integer = lstABB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub

        If cboABB_Fi.SelectedIndex < 0 Then Exit Sub

        Dim i As Integer = idx + 1
        With Bar_Add_Bottom_List(i)
            .B_Fi = CInt(cboABB_Fi.SelectedItem)
            .D_Loc = cboABB_Loc.SelectedIndex + 1
            .E_SNode = cboABB_SNode.SelectedIndex
            .F_SType = cboABB_SType.SelectedIndex + 1
            .G_ENode = cboABB_ENode.SelectedIndex
            .H_EType = cboABB_EType.SelectedIndex + 1
            Dim q As Integer = 1
            If Not Integer.TryParse(cboABB_Quantity.SelectedItem?.ToString, q) Then q = 1
            .C_Quantity = q
        End With

        ReList_ABB_Bar()
        ' Reselecting the edited row makes the list handler reload the combos from the stored
        ' record.
        lstABB_Bar.SelectedIndex = idx
        Draw_Model_Canvas()
    End Sub

    Private Sub butABB_Del_Click(sender As Object, e As RoutedEventArgs)
        Dim idx As Integer = lstABB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub

        Dim i As Integer = idx + 1
        ' Moves each later record down one slot and renumbers A_Label so labels match positions.
        ' With a count of 5, deleting record 2 moves 3→2, 4→3 and 5→4, and the count becomes 4.
        For j As Integer = i To Bar_Add_Bottom_Num - 1
            Bar_Add_Bottom_List(j) = Bar_Add_Bottom_List(j + 1)
            Bar_Add_Bottom_List(j).A_Label = j
        Next
        Bar_Add_Bottom_Num -= 1

        ReList_ABB_Bar()
        ReList_ABB_All()
        Draw_Model_Canvas()
    End Sub

    Private Sub butABB_Clear_Click(sender As Object, e As RoutedEventArgs)
        ' Only the count is reset; old entries stay in the array but lie beyond the count, which
        ' every loop and list uses as its bound.
        Bar_Add_Bottom_Num = 0
        ReList_ABB_Bar()
        Draw_Model_Canvas()
    End Sub

    ' ========== THÉP CHÍNH TRÊN (MTB) ==========

    Private Sub ReList_MTB_All()
        ' Both node combos share one list, "Gối 0" to "Gối Span_Num" (Span_Num + 1 items), and are
        ' reset to cover the whole beam, from 0 to Span_Num.
        _suppressEvents = True
        Dim nodeList2 = Enumerable.Range(0, Span_Num + 1).Select(Function(i) "Gối " & i.ToString).ToList
        ' Đầu nhịp đầy đủ (Gối 0..N) — reset to mặc định
        cboMTB_SNode.ItemsSource = nodeList2
        cboMTB_SNode.SelectedIndex = 0
        ' Chuyển về Gối N
        cboMTB_ENode.ItemsSource = nodeList2
        cboMTB_ENode.SelectedIndex = Span_Num
        _suppressEvents = False
        ReList_MTB_Bar()
    End Sub

    Private Sub ReList_MTB_Bar()
        ' ItemsSource is cleared first so the rebuilt list replaces the old one. Each row shows
        ' the label padded to width 2, the diameter, the quantity and the node range, for example
        ' " 3. Φ16×2  [1→3]".
        lstMTB_Bar.ItemsSource = Nothing
        lstMTB_Bar.ItemsSource = Enumerable.Range(1, Bar_Main_Top_Num).Select(Function(i) $"{Bar_Main_Top_List(i).A_Label,2}. Φ{Bar_Main_Top_List(i).B_Fi}×{Bar_Main_Top_List(i).C_Quantity}  [{Bar_Main_Top_List(i).D_SNode}→{Bar_Main_Top_List(i).E_ENode}]").ToList
    End Sub

    Private Sub cboMTB_Fi_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        ' These combos only redraw, and they do nothing while the flag is raised or a file is
        ' loading.
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    Private Sub cboMTB_SNode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    Private Sub cboMTB_ENode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    Private Sub lstMTB_Bar_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim idx As Integer = lstMTB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub
        Dim i As Integer = idx + 1

        _suppressEvents = True

        SelectComboByValue(cboMTB_Fi, Bar_Main_Top_List(i).B_Fi.ToString)

        ' D_SNode: 0-based → index trùng trực tiếp
        Dim sNodeIdx As Integer = Bar_Main_Top_List(i).D_SNode
        ' E_ENode: 0-based → index trùng trực tiếp
        Dim eNodeIdx As Integer = Bar_Main_Top_List(i).E_ENode

        ' Stored nodes are assigned as combo indices without a range check.
        cboMTB_SNode.SelectedIndex = sNodeIdx
        cboMTB_ENode.SelectedIndex = eNodeIdx

        ' Quantity 2 selects row 1; Math.Max clamps a 0 quantity to row 0.
        Dim qtyRow As Integer = Math.Max(0, Bar_Main_Top_List(i).C_Quantity - 1)
        If qtyRow < cboMTB_Quantity.Items.Count Then cboMTB_Quantity.SelectedIndex = qtyRow

        _suppressEvents = False
        Draw_Model_Canvas()
    End Sub

    Private Sub butMTB_Add_Click(sender As Object, e As RoutedEventArgs)

        If Bar_Main_Top_Num >= 49 Then Exit Sub
        If cboMTB_Fi.SelectedIndex < 0 Then Exit Sub

        Dim fi_value As Integer = CInt(cboMTB_Fi.SelectedItem)
        Dim sNode As Integer = cboMTB_SNode.SelectedIndex  ' 0-based, index trùng trực tiếp
        Dim eNode As Integer = cboMTB_ENode.SelectedIndex  ' 0-based, index trùng trực tiếp
        ' The end node must be strictly after the start node, so a zero-length bar cannot be
        ' entered from the combos.
        If eNode <= sNode Then
            MessageBox.Show("Gối cuối phải lớn hơn gối đầu.", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        ' GUARD: dedup — block if same span range already covered by existing mũ bar
        For bk = 1 To Bar_Main_Top_Num
            With Bar_Main_Top_List(bk)
                If .D_SNode < .E_ENode Then   ' exclude degenerate (left vertical) bars
                    ' The same open-interval overlap test as for the bottom bars, but across all
                    ' top main bars, since these have no layer: an existing 1→3 with a new 3→4 is
                    ' allowed.
                    If .D_SNode < eNode AndAlso .E_ENode > sNode Then
                        MessageBox.Show($"Nhịp {sNode + 1}→{eNode} đã có thép chính mũ (Φ{.B_Fi}×{.C_Quantity}). Xóa hoặc điều chỉnh nhịp trước khi thêm.", "Trùng thép mũ", MessageBoxButton.OK, MessageBoxImage.Warning)
                        Exit Sub
                    End If
                End If
            End With
        Next
        Dim q_value As Integer = 1
        If Not Integer.TryParse(cboMTB_Quantity.SelectedItem?.ToString, q_value) Then q_value = 1

        Dim fi_dec As Decimal
        Dim as_dec As Decimal
        fi_dec = CDec(fi_value)
        as_dec = Support_List(sNode).B_Section.A_B


        ' When split, the first record has D_SNode = E_ENode = sNode, a zero-length piece at the
        ' support that the guard above skips, and the second covers sNode→eNode. The eNode > sNode
        ' condition is already ensured by the earlier check.
        If sNode > 0 AndAlso as_dec > (2 * SYS_Bar_Ao1 * fi_dec) Then
            'Thêm thép chính mũ đoạn tại gối cột
            Bar_Main_Top_Num += 1
            With Bar_Main_Top_List(Bar_Main_Top_Num)
                .A_Label = Bar_Main_Top_Num
                .B_Fi = fi_value
                .C_Quantity = q_value
                .D_SNode = sNode
                .E_ENode = sNode
            End With
            'Thêm thép chính mũ đoạn giữa cột
            Bar_Main_Top_Num += 1
            With Bar_Main_Top_List(Bar_Main_Top_Num)
                .A_Label = Bar_Main_Top_Num
                .B_Fi = fi_value
                .C_Quantity = q_value
                .D_SNode = sNode
                .E_ENode = eNode
            End With
        Else
            Bar_Main_Top_Num += 1
            With Bar_Main_Top_List(Bar_Main_Top_Num)
                .A_Label = Bar_Main_Top_Num
                .B_Fi = fi_value
                .C_Quantity = q_value
                .D_SNode = sNode
                .E_ENode = eNode
            End With
        End If

        ReList_MTB_Bar()
        ' Selecting the new last row triggers the list handler, which reloads the combos from the
        ' stored record before the combos are advanced below.
        lstMTB_Bar.SelectedIndex = Bar_Main_Top_Num - 1
        Draw_Model_Canvas()

        ' Tự động chuyển sang nhịp tiếp theo sau khi thêm
        Dim nextEnd As Integer = Math.Min(eNode + 1, Span_Num)
        If nextEnd > eNode Then
            _suppressEvents = True
            cboMTB_SNode.SelectedIndex = eNode
            cboMTB_ENode.SelectedIndex = nextEnd
            _suppressEvents = False
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub butMTB_AddReActive_Click(sender As Object, e As RoutedEventArgs)
        ReList_MTB_All()
    End Sub

    Private Sub butMTB_Mod_Click(sender As Object, e As RoutedEventArgs)
        Dim idx As Integer = lstMTB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub

        If cboMTB_Fi.SelectedIndex < 0 Then Exit Sub

        Dim i As Integer = idx + 1
        ' The old quantity is kept because only a quantity change triggers the cascade below.
        Dim old_q As Integer = Bar_Main_Top_List(i).C_Quantity
        Dim new_q As Integer = 1
        If Not Integer.TryParse(cboMTB_Quantity.SelectedItem?.ToString, new_q) Then new_q = 1

        With Bar_Main_Top_List(i)
            .B_Fi = CInt(cboMTB_Fi.SelectedItem)
            .D_SNode = cboMTB_SNode.SelectedIndex
            .E_ENode = cboMTB_ENode.SelectedIndex
            .C_Quantity = new_q
        End With

        ' Cascade: xóa thép bổ sung đỉnh trên cùng nếu số lượng MTB thay đổi
        If old_q <> new_q Then
            ' The cascade uses the edited node range, not the range the record had before.
            CascadeDeleteATBLoc1(Bar_Main_Top_List(i).D_SNode, Bar_Main_Top_List(i).E_ENode)
        End If

        ReList_MTB_Bar()
        lstMTB_Bar.SelectedIndex = idx
        Draw_Model_Canvas()
    End Sub

    Private Sub butMTB_Del_Click(sender As Object, e As RoutedEventArgs)
        Dim idx As Integer = lstMTB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub

        Dim i As Integer = idx + 1
        ' The nodes are read before the shift, because afterwards slot i holds the next record.
        Dim sn As Integer = Bar_Main_Top_List(i).D_SNode
        Dim en As Integer = Bar_Main_Top_List(i).E_ENode

        For j As Integer = i To Bar_Main_Top_Num - 1
            Bar_Main_Top_List(j) = Bar_Main_Top_List(j + 1)
            Bar_Main_Top_List(j).A_Label = j
        Next
        Bar_Main_Top_Num -= 1

        ' Cascade: xóa thép bổ sung đỉnh trên cùng trong nhịp của thanh đã xóa
        CascadeDeleteATBLoc1(sn, en)

        ReList_MTB_Bar()
        ' Resets the node combos to the whole beam and rebuilds the list again.
        ReList_MTB_All()
        Draw_Model_Canvas()
    End Sub

    Private Sub butMTB_Clear_Click(sender As Object, e As RoutedEventArgs)
        Bar_Main_Top_Num = 0
        ' Clearing the main top bars also empties the extra top bars by resetting their count.
        Bar_Add_Top_Num = 0
        ReList_MTB_Bar()
        ReList_ATB_Bar()
        Draw_Model_Canvas()
    End Sub

    ' ========== THÉP BỔ SUNG TRÊN (ATB) ==========

    Private Function GetATBDefaultSType(sNode As Integer) As Integer
        ' Returns a 1-based type: 2 at the first support (node 0), otherwise 1. Callers subtract 1
        ' to get the combo index.
        Return If(sNode = 0, 2, 1)
    End Function

    Private Function GetATBDefaultEType(eNode As Integer) As Integer
        ' End type 2 only at the last support (Span_Num), otherwise 1.
        Return If(eNode = Span_Num, 2, 1)
    End Function

    ''' <summary>
    ''' Removes every layer-1 extra top bar whose span lies fully inside [sn, en], ends included.
    ''' With sn = 1 and en = 3, records 1→3 and 2→3 are removed and 0→2 is kept.
    ''' </summary>
    Private Sub CascadeDeleteATBLoc1(sn As Integer, en As Integer)
        Dim loc_value As Integer = 1
        Dim band_from As Integer = sn
        Dim band_to As Integer = en

        Dim i As Integer = 1
        ' The count is re-read on each pass, and i does not advance after a removal because the
        ' next record has moved into slot i.
        Do While i <= Bar_Add_Top_Num
            With Bar_Add_Top_List(i)
                If .D_Loc = loc_value AndAlso
                       .E_SNode >= band_from AndAlso
                       .G_ENode <= band_to Then

                    For j As Integer = i To Bar_Add_Top_Num - 1
                        Bar_Add_Top_List(j) = Bar_Add_Top_List(j + 1)
                        Bar_Add_Top_List(j).A_Label = j
                    Next
                    Bar_Add_Top_Num -= 1
                Else
                    i += 1
                End If
            End With
        Loop
        ReList_ATB_Bar()
    End Sub

    Private Sub ReList_ATB_All()
        ' Both node combos go to Gối 0. The start type becomes index 1 (type 2), and the end type
        ' becomes index 0 unless Span_Num is 0, in which case node 0 is also the last support.
        _suppressEvents = True
        Dim nodeList = Enumerable.Range(0, Span_Num + 1).Select(Function(i) "Gối " & i.ToString).ToList
        ' Reset đầu→cuối với map mặc định fresh cho gối đầu
        cboATB_SNode.ItemsSource = nodeList
        cboATB_SNode.SelectedIndex = 0
        cboATB_ENode.ItemsSource = nodeList
        cboATB_ENode.SelectedIndex = 0
        cboATB_SType.SelectedIndex = GetATBDefaultSType(0) - 1
        cboATB_EType.SelectedIndex = GetATBDefaultEType(0) - 1
        _suppressEvents = False
        ReList_ATB_Quantity_Only()  ' phá vỡ vòng lặp valueChange
        ReList_ATB_Bar()
    End Sub

    Private Sub ReList_ATB_Bar()
        lstATB_Bar.ItemsSource = Nothing
        lstATB_Bar.ItemsSource = Enumerable.Range(1, Bar_Add_Top_Num).Select(Function(i) $"{Bar_Add_Top_List(i).A_Label,2}. Φ{Bar_Add_Top_List(i).B_Fi}×{Bar_Add_Top_List(i).C_Quantity} L{Bar_Add_Top_List(i).D_Loc} [{Bar_Add_Top_List(i).E_SNode}({Bar_Add_Top_List(i).F_SType})→{Bar_Add_Top_List(i).G_ENode}({Bar_Add_Top_List(i).H_EType})]").ToList
    End Sub

    ''' <summary>
    ''' Changing the start node resets its type to that node's default under the flag, so the type
    ''' handler does not redraw and only the one redraw at the end runs.
    ''' </summary>
    Private Sub cboATB_SNode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Dim sNodeIndex As Integer = cboATB_SNode.SelectedIndex
        _suppressEvents = True
        cboATB_SType.SelectedIndex = GetATBDefaultSType(sNodeIndex) - 1
        _suppressEvents = False
        ReList_ATB_Quantity_Only()  ' rebuild qty mà không trigger cầu kép
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Mirror of the start-node handler: the end type defaults to 2 only when the last support is
    ''' chosen.
    ''' </summary>
    Private Sub cboATB_ENode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Dim eNodeIndex As Integer = cboATB_ENode.SelectedIndex
        _suppressEvents = True
        cboATB_EType.SelectedIndex = GetATBDefaultEType(eNodeIndex) - 1
        _suppressEvents = False
        ReList_ATB_Quantity_Only()  ' rebuild qty mà không trigger cầu kép
        Draw_Model_Canvas()
    End Sub

    Private Sub cboATB_SType_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    Private Sub cboATB_EType_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Changing the layer rebuilds the quantity choices before redrawing.
    ''' </summary>
    Private Sub cboATB_Loc_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Exit Sub
        ReList_ATB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    Private Sub lstATB_Bar_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim idx As Integer = lstATB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub
        Dim i As Integer = idx + 1

        _suppressEvents = True

        SelectComboByValue(cboATB_Fi, Bar_Add_Top_List(i).B_Fi.ToString)

        ' D_Loc: 1-based → index = D_Loc - 1
        Dim locIndex As Integer = Math.Max(0, Bar_Add_Top_List(i).D_Loc - 1)
        ' Layer 1 selects row 0; a layer past the item count keeps the previous row.
        If locIndex < cboATB_Loc.Items.Count Then cboATB_Loc.SelectedIndex = locIndex

        ' E_SNode: giữ nguyên giá trị 0-based
        Dim sNodeGoi As Integer = Bar_Add_Top_List(i).E_SNode
        ' F_SType: 1-based (1 hoặc 2) → index = F_SType - 1
        Dim sTypeIndex As Integer = Math.Max(0, Bar_Add_Top_List(i).F_SType - 1)
        ' G_ENode: giữ nguyên giá trị 0-based
        Dim eNodeGoi As Integer = Bar_Add_Top_List(i).G_ENode
        ' H_EType: 1-based (1 hoặc 2) → index = H_EType - 1
        Dim eTypeIndex As Integer = Math.Max(0, Bar_Add_Top_List(i).H_EType - 1)

        ' Gán SNode (.E_SNode lưu 0-based trực tiếp)
        If sNodeGoi >= 0 AndAlso sNodeGoi < cboATB_SNode.Items.Count Then cboATB_SNode.SelectedIndex = sNodeGoi
        ' Gán SType: chỉ có 2 phần tử [1, 2]
        If sTypeIndex < cboATB_SType.Items.Count Then cboATB_SType.SelectedIndex = sTypeIndex
        ' Gán ENode
        If eNodeGoi >= 0 AndAlso eNodeGoi < cboATB_ENode.Items.Count Then cboATB_ENode.SelectedIndex = eNodeGoi
        ' Gán EType: chỉ có 2 phần tử [1, 2]
        If eTypeIndex < cboATB_EType.Items.Count Then cboATB_EType.SelectedIndex = eTypeIndex

        ' Quantity: List(1-4) → index = C_Quantity - 1
        Dim qtyRow As Integer = Math.Max(0, Bar_Add_Top_List(i).C_Quantity - 1)
        ' Quantity 4 selects row 3 when that row exists.
        If qtyRow < cboATB_Quantity.Items.Count Then cboATB_Quantity.SelectedIndex = qtyRow

        ' The flag is cleared only after all the combos are set, so a single redraw follows.
        _suppressEvents = False
        Draw_Model_Canvas()
    End Sub

#End Region

End Class
End Namespace
