' Handles the WPF events for the ABB, MTB and ATB tabs of the beam form, plus loading one span's
' stirrup record into its controls. Each bar kind lives in a 1-based record array with a separate
' count and is edited through combo boxes. Add handlers check the new range against stored
' records, append one or two records, refresh the list box and canvas, then step the node combos
' forward. Modify overwrites the selected record, delete shifts later records down and renumbers
' them, and MTB changes cascade into ATB layer-1 records. The shared _suppressEvents flag mutes
' selection handlers while code sets combos itself.
Imports System.Windows.Controls
Imports sxcad.KHUNG_BETONG_CT_REBAR

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits System.Windows.Window

    ' =========================================================================
    ' BH8.2  EVENTS — TAB 6.ABB: THÉP BỔ SUNG ĐÁY (DƯƠNG)
    ' =========================================================================

    Private Sub butABB_Add_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Adding is refused once 49 records exist, and also when no Fi item is selected.
        If Bar_Add_Bottom_Num >= 49 Then Exit Sub
        If cboABB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim fi As Integer = CInt(cboABB_Fi.SelectedItem)
        ' Loc, SType and EType are stored 1-based, so combo index 0 becomes 1 and an empty combo
        ' gives 0; SNode and ENode stay 0-based support numbers, clamped to 0 when nothing is
        ' selected (index -1).
        Dim loc As Integer = cboABB_Loc.SelectedIndex + 1
        Dim sn As Integer = Math.Max(0, cboABB_SNode.SelectedIndex)
        Dim st As Integer = cboABB_SType.SelectedIndex + 1
        Dim en As Integer = Math.Max(0, cboABB_ENode.SelectedIndex)
        Dim et As Integer = cboABB_EType.SelectedIndex + 1
        Dim qty As Integer = 1
        ' TryParse leaves qty at 0 on failure, so the explicit reset makes an empty or non-numeric
        ' quantity item count as 1.
        If Not Integer.TryParse(cboABB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1

        ' ── Kiểm tra trùng vị trí với thép bổ sung đáy đã có (cùng lớp) ─
        For i = 1 To Bar_Add_Bottom_Num
            With Bar_Add_Bottom_List(i)
                ' Two same-layer ranges overlap only when each starts strictly before the other
                ' ends, so ranges that merely touch at a support pass: existing 0→2 against new
                ' 2→3 gives 0 < 3 true but 2 > 2 false, so it is accepted.
                If .D_Loc = loc AndAlso .E_SNode < en AndAlso .G_ENode > sn Then
                    System.Windows.MessageBox.Show(
                        $"Nhịp {sn + 1}→{en} đã có thép bổ sung đáy lớp {loc} (Φ{ .B_Fi}×{ .C_Quantity}). Xóa hoặc điều chỉnh nhịp trước khi thêm.",
                        "Trùng thép bổ sung đáy", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
                    Exit Sub
                End If
            End With
        Next i

        ' ao1 is the selected Fi as Decimal; the split test below compares the section width A_B
        ' at the start support with 2 × SYS_Bar_Ao1 × ao1.
        Dim ao1 As Decimal = fi
        Dim bw As Decimal = Support_List(sn).B_Section.A_B
        ' A split happens only for an interior start support (sn > 0), a forward range and a wide
        ' enough section; if SYS_Bar_Ao1 were 2, Fi 20 would need A_B above 80. Start support 0,
        ' en ≤ sn or a narrow section all fall through to a single record.
        If sn > 0 AndAlso en > sn AndAlso bw > 2 * SYS_Bar_Ao1 * ao1 Then
            ' ── Bổ sung ở giữa: 2 phần ──────────────────────────────────────
            ' Phần A: gối đầu → gối cuối, kiểu cuối = 2
            Bar_Add_Bottom_Num += 1
            ' Both halves share Fi, quantity, layer and node range and differ only in their ends:
            ' the first keeps the chosen start type and ends with type 2, the second starts with
            ' type 3 and keeps the chosen end type.
            With Bar_Add_Bottom_List(Bar_Add_Bottom_Num)
                .A_Label = Bar_Add_Bottom_Num : .B_Fi = fi : .C_Quantity = qty
                .D_Loc = loc : .E_SNode = sn : .F_SType = st : .G_ENode = en : .H_EType = 2
            End With
            ' Phần B: kiểu đầu = 3 → gối cuối
            Bar_Add_Bottom_Num += 1
            With Bar_Add_Bottom_List(Bar_Add_Bottom_Num)
                .A_Label = Bar_Add_Bottom_Num : .B_Fi = fi : .C_Quantity = qty
                .D_Loc = loc : .E_SNode = sn : .F_SType = 3 : .G_ENode = en : .H_EType = et
            End With
        Else
            ' ── Full span hoặc đầu dầm ──────────────────────────────────────
            Bar_Add_Bottom_Num += 1
            ' Single record taking every field directly from the combos.
            With Bar_Add_Bottom_List(Bar_Add_Bottom_Num)
                .A_Label = Bar_Add_Bottom_Num : .B_Fi = fi : .C_Quantity = qty
                .D_Loc = loc : .E_SNode = sn : .F_SType = st : .G_ENode = en : .H_EType = et
            End With
        End If
        ' The list and canvas are refreshed before the combos move, so the stored bar is drawn
        ' before the selection advances.
        ReList_ABB_Bar() : Draw_Model_Canvas()

        ' ── Auto-advance sang nhịp tiếp: đưa gối bắt đầu mới lên giá trị vừa kết thúc
        Dim newsn As Integer = Math.Min(en + 1, Span_Num)
        ' newsn is clamped to Span_Num, so a bar ending at the last support leaves the combos
        ' where they are; otherwise, e.g. en = 2, the start combo moves to support 2 and the end
        ' combo to 3.
        If newsn > en Then
            ' Setting both node combos here would otherwise trigger their handlers twice; the
            ' quantity list and canvas are refreshed once after the flag is cleared.
            _suppressEvents = True
            cboABB_SNode.SelectedIndex = en
            cboABB_ENode.SelectedIndex = newsn
            _suppressEvents = False
            ReList_ABB_Quantity_Only()
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub butABB_AddReActive_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Same refresh that the delete handler runs after removing a record.
        ReList_ABB_All()
    End Sub

    Private Sub butABB_Mod_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' List position selIdx maps to record selIdx + 1 because the arrays are used 1-based.
        Dim selIdx As Integer = lstABB_Bar.SelectedIndex
        If selIdx < 0 OrElse cboABB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1, qty As Integer = 1
        If Not Integer.TryParse(cboABB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
        ' Unlike add, there is no overlap check or split here, and node indices are copied without
        ' the Math.Max clamp.
        With Bar_Add_Bottom_List(i)
            .B_Fi = CInt(cboABB_Fi.SelectedItem)
            .D_Loc = cboABB_Loc.SelectedIndex + 1
            .E_SNode = cboABB_SNode.SelectedIndex
            .F_SType = cboABB_SType.SelectedIndex + 1
            .G_ENode = cboABB_ENode.SelectedIndex
            .H_EType = cboABB_EType.SelectedIndex + 1
            .C_Quantity = qty
        End With
        ' Re-selecting selIdx after the list is rebuilt keeps the edited record highlighted.
        ReList_ABB_Bar() : lstABB_Bar.SelectedIndex = selIdx : Draw_Model_Canvas()
    End Sub

    Private Sub butABB_Del_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim selIdx As Integer = lstABB_Bar.SelectedIndex : If selIdx < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1
        ' Each later record moves one slot down and A_Label is rewritten to its new index, so
        ' labels stay equal to positions 1..count; the old last slot keeps a copy but lies beyond
        ' the count.
        For j = i To Bar_Add_Bottom_Num - 1
            Bar_Add_Bottom_List(j) = Bar_Add_Bottom_List(j + 1) : Bar_Add_Bottom_List(j).A_Label = j
        Next j
        Bar_Add_Bottom_Num -= 1 : ReList_ABB_Bar() : ReList_ABB_All() : Draw_Model_Canvas()
    End Sub

    Private Sub butABB_Clear_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Clearing only zeroes the count; the array contents remain but the shown loops and lists
        ' never read past the count.
        Bar_Add_Bottom_Num = 0 : ReList_ABB_Bar() : Draw_Model_Canvas()
    End Sub

    ' =========================================================================
    ' BH8.4  EVENTS — TAB 6.MTB: THÉP CHÍNH MŨ (ÂM)
    ' =========================================================================

    Private Sub ReList_MTB_All()
        ' Populate Support combos (D_SNode = gối đầu, E_ENode = gối cuối)
        _suppressEvents = True
        ' Items run Gối 0..Gối Span_Num, one more than the number of spans, so SelectedIndex
        ' equals the support number; the same list instance backs both combos.
        Dim node_items = Enumerable.Range(0, Span_Num + 1).Select(Function(i) $"Gối {i}").ToList()
        cboMTB_SNode.ItemsSource = node_items : cboMTB_SNode.SelectedIndex = 0
        ' Defaults cover the whole beam, from the first support to the last.
        cboMTB_ENode.ItemsSource = node_items : cboMTB_ENode.SelectedIndex = Span_Num
        _suppressEvents = False
        ReList_MTB_Bar()
    End Sub

    Private Sub ReList_MTB_Bar()
        ' Clearing ItemsSource before assigning the newly built list drops the old items and
        ' selection.
        lstMTB_Bar.ItemsSource = Nothing
        ' Each entry reads "label. ΦFi×qty [start→end]" with the label right-aligned in two
        ' characters; with a count of 0, Enumerable.Range(1, 0) yields an empty list.
        lstMTB_Bar.ItemsSource = Enumerable.Range(1, Bar_Main_Top_Num).Select(
            Function(i) $"{Bar_Main_Top_List(i).A_Label,2}. Φ{ Bar_Main_Top_List(i).B_Fi}×{ Bar_Main_Top_List(i).C_Quantity}  [{ Bar_Main_Top_List(i).D_SNode}→{ Bar_Main_Top_List(i).E_ENode}]").ToList()
    End Sub

    Private Sub cboMTB_Fi_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        ' Muted while code is setting combos or while SYS_Load_File_Status is set, so only user
        ' changes trigger a redraw.
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        Draw_Model_Canvas()
    End Sub

    Private Sub cboMTB_SNode_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        Draw_Model_Canvas()
    End Sub

    Private Sub cboMTB_ENode_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        Draw_Model_Canvas()
    End Sub

    Private Sub lstMTB_Bar_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim selIdx As Integer = lstMTB_Bar.SelectedIndex
        If selIdx < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1
        ' The record is copied back into the combos with handlers muted, then the canvas is
        ' redrawn once at the end.
        _suppressEvents = True
        SelectComboByValue(cboMTB_Fi, Bar_Main_Top_List(i).B_Fi.ToString())
        Dim sn As Integer = Bar_Main_Top_List(i).D_SNode
        Dim en As Integer = Bar_Main_Top_List(i).E_ENode
        cboMTB_SNode.SelectedIndex = sn
        cboMTB_ENode.SelectedIndex = en
        ' The quantity combo index is quantity − 1, so item order is taken to be 1, 2, 3…; a
        ' quantity beyond the item count leaves the combo unchanged.
        Dim qtyIdx = Math.Max(0, Bar_Main_Top_List(i).C_Quantity - 1)
        If qtyIdx < cboMTB_Quantity.Items.Count Then cboMTB_Quantity.SelectedIndex = qtyIdx
        _suppressEvents = False
        Draw_Model_Canvas()
    End Sub

    Private Sub butMTB_Add_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If Bar_Main_Top_Num >= 49 Then Exit Sub
        If cboMTB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim fi As Integer = CInt(cboMTB_Fi.SelectedItem)
        Dim sn As Integer = cboMTB_SNode.SelectedIndex
        Dim en As Integer = cboMTB_ENode.SelectedIndex
        ' Main top bars entered here need a forward range, even though the split below itself
        ' stores a record whose start equals its end.
        If en <= sn Then
            System.Windows.MessageBox.Show("Gối cuối phải lớn hơn gối đầu.", "Lỗi", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            Exit Sub
        End If

        ' ── Kiểm tra trùng vị trí với thép mũ đã có (D_SNode < E_ENode) ─────
        For i0 = 1 To Bar_Main_Top_Num
            With Bar_Main_Top_List(i0)
                ' The first term skips stored point records (D_SNode = E_ENode) such as split part
                ' A, so only real ranges block; the strict comparisons let ranges that meet at one
                ' support pass.
                If .D_SNode < .E_ENode AndAlso .D_SNode < en AndAlso .E_ENode > sn Then
                    System.Windows.MessageBox.Show(
                        $"Nhịp {sn + 1}→{en} đã có thép chính mũ (Φ{ .B_Fi}×{ .C_Quantity}). Xóa hoặc điều chỉnh nhịp trước khi thêm.",
                        "Trùng thép mũ", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
                    Exit Sub
                End If
            End With
        Next i0

        ' ── Tính số lượng và kiểm tra bw ──────────────────────────────────
        Dim qty = 1 : If Not Integer.TryParse(cboMTB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
        Dim bw As Decimal = Support_List(sn).B_Section.A_B
        ' Split when the start support is interior and its width exceeds 2 × SYS_Bar_Ao1 × Fi:
        ' part A is a point record at sn and part B the range sn→en, e.g. sn = 1, en = 3 stores
        ' [1→1] and [1→3].
        If sn > 0 AndAlso bw > 2 * SYS_Bar_Ao1 * fi Then
            ' Phần A: tại gối đầu (D_SNode = E_ENode)
            Bar_Main_Top_Num += 1
            With Bar_Main_Top_List(Bar_Main_Top_Num)
                .A_Label = Bar_Main_Top_Num
                .B_Fi = fi : .C_Quantity = qty
                .D_SNode = sn : .E_ENode = sn
            End With
            ' Phần B: gối đầu → gối cuối
            Bar_Main_Top_Num += 1
            With Bar_Main_Top_List(Bar_Main_Top_Num)
                .A_Label = Bar_Main_Top_Num
                .B_Fi = fi : .C_Quantity = qty
                .D_SNode = sn : .E_ENode = en
            End With
        Else
            Bar_Main_Top_Num += 1
            With Bar_Main_Top_List(Bar_Main_Top_Num)
                .A_Label = Bar_Main_Top_Num
                .B_Fi = fi : .C_Quantity = qty
                .D_SNode = sn : .E_ENode = en
            End With
        End If
        ReList_MTB_Bar()
        ' Selecting the new last record fires lstMTB_Bar_SelectedIndexChanged, which loads it into
        ' the combos before the advance below overwrites the node combos.
        lstMTB_Bar.SelectedIndex = Bar_Main_Top_Num - 1
        Draw_Model_Canvas()

        ' ── Auto-advance sang nhịp tiếp theo ────────────────────────────────
        Dim newsn As Integer = Math.Min(en + 1, Span_Num)
        ' Same advance as ABB: the start moves to the old end and the end one support further,
        ' unless en is already the last support.
        If newsn > en Then
            _suppressEvents = True
            cboMTB_SNode.SelectedIndex = en
            cboMTB_ENode.SelectedIndex = newsn
            _suppressEvents = False
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub butMTB_AddReActive_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ReList_MTB_All()
    End Sub

    Private Sub butMTB_Mod_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim selIdx As Integer = lstMTB_Bar.SelectedIndex
        If selIdx < 0 OrElse cboMTB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1
        ' The old quantity is kept so that ATB layer-1 bars are cascaded away only when the
        ' quantity actually changes.
        Dim oldQty As Integer = Bar_Main_Top_List(i).C_Quantity
        Dim newQty As Integer = 1
        If Not Integer.TryParse(cboMTB_Quantity.SelectedItem?.ToString(), newQty) Then newQty = 1
        With Bar_Main_Top_List(i)
            .B_Fi = CInt(cboMTB_Fi.SelectedItem)
            .D_SNode = cboMTB_SNode.SelectedIndex : .E_ENode = cboMTB_ENode.SelectedIndex
            .C_Quantity = newQty
        End With
        If oldQty <> newQty Then
            ' The cascade uses the record's new range, read after the overwrite above.
            CascadeDeleteATBLoc1(Bar_Main_Top_List(i).D_SNode, Bar_Main_Top_List(i).E_ENode)
        End If
        ReList_MTB_Bar() : lstMTB_Bar.SelectedIndex = selIdx : Draw_Model_Canvas()
    End Sub

    Private Sub butMTB_Del_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim selIdx As Integer = lstMTB_Bar.SelectedIndex : If selIdx < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1
        ' Cascade: lưu range trước khi xóa, sẽ xóa sub-bars sau
        Dim delSN As Integer = Bar_Main_Top_List(i).D_SNode
        Dim delEN As Integer = Bar_Main_Top_List(i).E_ENode
        For j = i To Bar_Main_Top_Num - 1
            Bar_Main_Top_List(j) = Bar_Main_Top_List(j + 1) : Bar_Main_Top_List(j).A_Label = j
        Next j
        Bar_Main_Top_Num -= 1
        ' CascadeDeleteATBLoc1 reads and edits only the ATB array, so the MTB shift above does not
        ' change its result.
        CascadeDeleteATBLoc1(delSN, delEN)
        ReList_MTB_Bar() : ReList_MTB_All() : Draw_Model_Canvas()
    End Sub

    Private Sub butMTB_Clear_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Bar_Main_Top_Num = 0
        ' Clearing main top bars also empties every ATB record in all layers, while the cascade
        ' removes only layer-1 bars inside a range.
        Bar_Add_Top_Num = 0
        ReList_MTB_Bar() : ReList_ATB_Bar() : Draw_Model_Canvas()
    End Sub

    ' =========================================================================
    ' BH8.3  EVENTS — TAB 6.ATB: THÉP MŨ BỔ SUNG (ÂM)
    ' =========================================================================

    Private Function GetATBDefaultSType(sNode As Integer) As Integer
        ' Default start type is 2 at the first support and 1 elsewhere; callers subtract 1 to get
        ' the combo index.
        If sNode = 0 Then Return 2 Else Return 1
    End Function

    Private Function GetATBDefaultEType(eNode As Integer) As Integer
        ' Default end type is 2 at the last support and 1 elsewhere.
        If eNode = Span_Num Then Return 2 Else Return 1
    End Function

    Private Sub CascadeDeleteATBLoc1(sn As Integer, en As Integer)
        ' Xóa thép mũ bổ sung lớp 1 nằm trong khoảng [sn, en]
        Dim i As Integer = 1
        ' A manual loop is used because after a removal the next record has moved into slot i, so
        ' i advances only when nothing was removed.
        Do While i <= Bar_Add_Top_Num
            ' A record is removed when it is layer 1 and lies fully inside [sn, en], inclusive at
            ' both ends; for range 1→3, records 1→1, 2→3 and 1→3 go while 0→2 stays.
            If Bar_Add_Top_List(i).D_Loc = 1 AndAlso Bar_Add_Top_List(i).E_SNode >= sn AndAlso Bar_Add_Top_List(i).G_ENode <= en Then
                For j = i To Bar_Add_Top_Num - 1
                    Bar_Add_Top_List(j) = Bar_Add_Top_List(j + 1) : Bar_Add_Top_List(j).A_Label = j
                Next j
                Bar_Add_Top_Num -= 1
            Else
                i += 1
            End If
        Loop
        ReList_ATB_Bar()
    End Sub

    Private Sub ReList_ATB_All()
        _suppressEvents = True
        Dim node_items = Enumerable.Range(0, Span_Num + 1).Select(Function(i) $"Gối {i}").ToList()
        cboATB_SNode.ItemsSource = node_items : cboATB_SNode.SelectedIndex = 0
        ' Both node combos start at support 0, a point record at the first support; the types get
        ' that support's defaults, start 2 and end 1 unless Span_Num is 0, when the end is 2 as
        ' well.
        cboATB_ENode.ItemsSource = node_items : cboATB_ENode.SelectedIndex = 0
        cboATB_SType.SelectedIndex = GetATBDefaultSType(0) - 1
        cboATB_EType.SelectedIndex = GetATBDefaultEType(0) - 1
        _suppressEvents = False
        ' The quantity choices are rebuilt for the new selection before the bar list is refilled.
        ReList_ATB_Quantity_Only()
        ReList_ATB_Bar()
    End Sub

    Private Sub ReList_ATB_Bar()
        lstATB_Bar.ItemsSource = Nothing
        ' Same format as MTB plus the layer after "L" and each end's type in parentheses.
        lstATB_Bar.ItemsSource = Enumerable.Range(1, Bar_Add_Top_Num).Select(
            Function(i) $"{Bar_Add_Top_List(i).A_Label,2}. Φ{ Bar_Add_Top_List(i).B_Fi}×{ Bar_Add_Top_List(i).C_Quantity} L{ Bar_Add_Top_List(i).D_Loc} [{ Bar_Add_Top_List(i).E_SNode}({ Bar_Add_Top_List(i).F_SType})→{ Bar_Add_Top_List(i).G_ENode}({ Bar_Add_Top_List(i).H_EType})]").ToList()
    End Sub

    Private Sub cboATB_SNode_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        Dim sn As Integer = cboATB_SNode.SelectedIndex
        _suppressEvents = True
        ' Picking a start support replaces any manual start type with that support's default; the
        ' change is muted so the type handler does not redraw a second time.
        cboATB_SType.SelectedIndex = GetATBDefaultSType(sn) - 1
        _suppressEvents = False
        ReList_ATB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    Private Sub cboATB_ENode_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        Dim en As Integer = cboATB_ENode.SelectedIndex
        _suppressEvents = True
        ' Same rule for the end: the end type is reset to the default for the chosen support.
        cboATB_EType.SelectedIndex = GetATBDefaultEType(en) - 1
        _suppressEvents = False
        ReList_ATB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    Private Sub cboATB_SType_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        Draw_Model_Canvas()
    End Sub

    Private Sub cboATB_EType_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        Draw_Model_Canvas()
    End Sub

    Private Sub cboATB_Loc_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        If _suppressEvents OrElse SYS_Load_File_Status Then Return
        ' A layer change rebuilds the quantity choices, as node changes do.
        ReList_ATB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    Private Sub lstATB_Bar_SelectedIndexChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim selIdx As Integer = lstATB_Bar.SelectedIndex
        If selIdx < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1
        _suppressEvents = True
        SelectComboByValue(cboATB_Fi, Bar_Add_Top_List(i).B_Fi.ToString())
        ' Indices are clamped below at 0 and skipped when past the item count, so values outside a
        ' combo's items leave that combo on its previous selection.
        Dim locIdx As Integer = Math.Max(0, Bar_Add_Top_List(i).D_Loc - 1)
        If locIdx < cboATB_Loc.Items.Count Then cboATB_Loc.SelectedIndex = locIdx
        Dim sn As Integer = Bar_Add_Top_List(i).E_SNode
        Dim stIdx As Integer = Math.Max(0, Bar_Add_Top_List(i).F_SType - 1)
        Dim en As Integer = Bar_Add_Top_List(i).G_ENode
        Dim etIdx As Integer = Math.Max(0, Bar_Add_Top_List(i).H_EType - 1)
        If sn >= 0 AndAlso sn < cboATB_SNode.Items.Count Then cboATB_SNode.SelectedIndex = sn
        If stIdx < cboATB_SType.Items.Count Then cboATB_SType.SelectedIndex = stIdx
        If en >= 0 AndAlso en < cboATB_ENode.Items.Count Then cboATB_ENode.SelectedIndex = en
        If etIdx < cboATB_EType.Items.Count Then cboATB_EType.SelectedIndex = etIdx
        Dim qtyIdx As Integer = Math.Max(0, Bar_Add_Top_List(i).C_Quantity - 1)
        If qtyIdx < cboATB_Quantity.Items.Count Then cboATB_Quantity.SelectedIndex = qtyIdx
        _suppressEvents = False
        Draw_Model_Canvas()
    End Sub

    Private Sub butATB_Add_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If Bar_Add_Top_Num >= 49 Then Exit Sub
        If cboATB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim fi As Integer = CInt(cboATB_Fi.SelectedItem)
        Dim qty As Integer = 1
        If Not Integer.TryParse(cboATB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
        Dim sn As Integer = cboATB_SNode.SelectedIndex
        Dim en As Integer = cboATB_ENode.SelectedIndex
        Dim loc As Integer = cboATB_Loc.SelectedIndex + 1

        ' ── Kiểm tra trùng vị trí với thép mũ bổ sung đã có ────────────────
        For i0 = 1 To Bar_Add_Top_Num
            Dim bar = Bar_Add_Top_List(i0)
            ' A record whose start equals its end is a bar at one support; point and range records
            ' are checked separately and never block each other.
            Dim atSupport As Boolean = (sn = en)
            Dim barAtSupport As Boolean = (bar.E_SNode = bar.G_ENode)
            If atSupport Then
                ' Point case: blocked only by another point record at the same support and in the
                ' same layer.
                If barAtSupport AndAlso bar.E_SNode = sn AndAlso bar.D_Loc = loc Then
                    System.Windows.MessageBox.Show(
                        $"Đã có thép mũ bổ sung tại Gối {sn} (Φ{bar.B_Fi}×{bar.C_Quantity}). Xóa trước khi thêm.",
                        "Trùng thép mũ bổ sung", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
                    Exit Sub
                End If
            End If
            ' Range case: the same strict overlap rule as ABB, within the same layer only.
            If Not atSupport AndAlso Not barAtSupport AndAlso bar.D_Loc = loc AndAlso bar.E_SNode < en AndAlso bar.G_ENode > sn Then
                System.Windows.MessageBox.Show(
                    $"Nhịp {sn + 1}→{en} đã có thép mũ bổ sung lớp {loc} (Φ{bar.B_Fi}×{bar.C_Quantity}). Xóa hoặc điều chỉnh nhịp trước khi thêm.",
                    "Trùng thép mũ bổ sung", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
                Exit Sub
            End If
        Next i0

        ' ATB stores exactly one record per add, with no width-based split.
        Bar_Add_Top_Num += 1
        With Bar_Add_Top_List(Bar_Add_Top_Num)
            .A_Label = Bar_Add_Top_Num : .B_Fi = fi : .C_Quantity = qty
            .D_Loc = cboATB_Loc.SelectedIndex + 1
            .E_SNode = cboATB_SNode.SelectedIndex
            .F_SType = cboATB_SType.SelectedIndex + 1
            .G_ENode = cboATB_ENode.SelectedIndex
            .H_EType = cboATB_EType.SelectedIndex + 1
        End With
        ReList_ATB_Bar() : Draw_Model_Canvas()

        ' ── Auto-advance sang gối tiếp theo ─────────────────────────────────
        Dim lastEn As Integer = cboATB_ENode.SelectedIndex
        ' The advance moves to a point record at the next support: after a bar ending at support
        ' 1, both node combos go to 2 and the types take support 2's defaults; nothing moves once
        ' the last support is reached.
        Dim newsn As Integer = Math.Min(lastEn + 1, Span_Num)
        If newsn > lastEn Then
            _suppressEvents = True
            cboATB_SNode.SelectedIndex = newsn
            cboATB_ENode.SelectedIndex = newsn
            cboATB_SType.SelectedIndex = GetATBDefaultSType(newsn) - 1
            cboATB_EType.SelectedIndex = GetATBDefaultEType(newsn) - 1
            _suppressEvents = False
            ReList_ATB_Quantity_Only()
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub butATB_AddReActive_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ReList_ATB_All()
    End Sub

    Private Sub butATB_Mod_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim selIdx As Integer = lstATB_Bar.SelectedIndex
        If selIdx < 0 OrElse cboATB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1, qty As Integer = 1
        If Not Integer.TryParse(cboATB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
        ' Like the other modify handlers, this overwrites every field from the combos without the
        ' overlap check.
        With Bar_Add_Top_List(i)
            .B_Fi = CInt(cboATB_Fi.SelectedItem)
            .D_Loc = cboATB_Loc.SelectedIndex + 1
            .E_SNode = cboATB_SNode.SelectedIndex
            .F_SType = cboATB_SType.SelectedIndex + 1
            .G_ENode = cboATB_ENode.SelectedIndex
            .H_EType = cboATB_EType.SelectedIndex + 1
            .C_Quantity = qty
        End With
        ReList_ATB_Bar() : lstATB_Bar.SelectedIndex = selIdx : Draw_Model_Canvas()
    End Sub

    Private Sub butATB_Del_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim selIdx As Integer = lstATB_Bar.SelectedIndex : If selIdx < 0 Then Exit Sub
        Dim i As Integer = selIdx + 1
        For j = i To Bar_Add_Top_Num - 1
            Bar_Add_Top_List(j) = Bar_Add_Top_List(j + 1) : Bar_Add_Top_List(j).A_Label = j
        Next j
        ' Unlike MTB delete, nothing cascades and the node combos are not reset.
        Bar_Add_Top_Num -= 1 : ReList_ATB_Bar() : Draw_Model_Canvas()
    End Sub

    Private Sub butATB_Clear_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Bar_Add_Top_Num = 0 : ReList_ATB_Bar() : Draw_Model_Canvas()
    End Sub

    ' =========================================================================
    ' BH8.5  EVENTS — TAB 6.STI: THÉP ĐAI
    ' =========================================================================

    Private Sub Return_Stirrup_Info()
        ' With no spans there is no span record to display.
        If Span_Num = 0 Then Exit Sub

        _suppressEvents = True

        ' _currentSpan is used directly as the Stirrup_List index for every control below.
        Dim sp As Integer = _currentSpan

        ' Nhãn nhịp hiện tại
        lblSTI_CurrentSpan.Text = "Nhịp " & sp.ToString()

        ' Φ đai
        SelectComboByValue(cboSTI_Fi, Stirrup_List(sp).B_Fi.ToString())

        ' Chế độ bố trí đai
        Dim distrIdx As Integer = Math.Max(0, Stirrup_List(sp).C_Distr_Type - 1)
        ' C_Distr_Type is stored 1-based; 0 or less maps to the first entry.
        cboSTI_Distr_Type.SelectedIndex = distrIdx

        ' Loại đai cơ bản
        txtSTI_A1.Text = Stirrup_List(sp).D_A1.ToString()
        txtSTI_A2.Text = Stirrup_List(sp).E_A2.ToString()

        ' Template đai
        Dim typeIdx As Integer = Stirrup_List(sp).F_Type_ID - 1
        ' F_Type_ID is also 1-based; 0 or less falls back to index 4, the fifth template entry.
        If typeIdx < 0 Then typeIdx = 4
        cboSTI_Type.SelectedIndex = typeIdx

        _suppressEvents = False

        ' Handlers are re-enabled before Update_STI_Display, so the display refresh runs once with
        ' all controls already set.
        Update_STI_Display()
    End Sub

End Class
End Namespace
