' Event handlers of the beam steel design window that edit the shared model molSYS_VAR. They copy
' slab settings across spans, edit support type, section, stirrups and axis labels, maintain the
' main bottom bar list, and limit quantities for the ABB and ATB bars. Each handler reads the
' current index fields (_currentSpan, _currentSupport) or the combo selections, writes into
' molSYS_VAR, and usually calls Draw_Model_Canvas to redraw. Supports are numbered 0 to Span_Num
' and span n lies between supports n-1 and n, so a node range j→i covers spans j+1 to i. Code that
' fills controls first sets _suppressEvents, so the change handlers it triggers do not write back
' into the model.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace KHUNG_BTCT_3D

Partial Public Class BeamSteelDesignForm
    Inherits Window

#If False Then ' fields the XAML generates (the build takes those)
    Friend WithEvents lblCurrentSupport As TextBlock
    Friend WithEvents cboSUP_Type As ComboBox
    Friend WithEvents txtSUP_Cx As TextBox
    Friend WithEvents txtSUP_Dx As TextBox
    Friend WithEvents txtSUP_H As TextBox
    Friend WithEvents chkSUP_HasTypical As CheckBox
    Friend WithEvents txtSUP_Stirrup_Num As TextBox
    Friend WithEvents txtSUP_Axis_Label As TextBox
    Friend WithEvents cboMBB_Fi As ComboBox
    Friend WithEvents cboMBB_SNode As ComboBox
    Friend WithEvents cboMBB_ENode As ComboBox
    Friend WithEvents cboMBB_Quantity As ComboBox
    Friend WithEvents lstMBB_Bar As ListBox
    Friend WithEvents cboABB_Loc As ComboBox
    Friend WithEvents cboABB_SNode As ComboBox
    Friend WithEvents cboABB_ENode As ComboBox
    Friend WithEvents cboABB_Quantity As ComboBox
    Friend WithEvents lstABB_Bar As ListBox
    Friend WithEvents cboATB_Loc As ComboBox
    Friend WithEvents cboATB_SNode As ComboBox
    Friend WithEvents cboATB_ENode As ComboBox
    Friend WithEvents cboATB_Quantity As ComboBox
#End If

#Region "SLAB"

    ''' <summary>
    ''' Copies the left and right slab settings (A_Enable, B_Hf, C_Cf) of the current span onto
    ''' every span from it through Span_Num. The source span is included and copies onto itself.
    ''' Nothing is redrawn here.
    ''' </summary>
    Private Sub butSLB_ApplyToAfter_Click(sender As Object, e As RoutedEventArgs)
        Dim i As Integer = _currentSpan
        Dim j As Integer
        For j = i To molSYS_VAR.Span_Num
            molSYS_VAR.Span_List(j).C_Slab.A_Left.A_Enable = molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable
            molSYS_VAR.Span_List(j).C_Slab.A_Left.B_Hf = molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf
            molSYS_VAR.Span_List(j).C_Slab.A_Left.C_Cf = molSYS_VAR.Span_List(i).C_Slab.A_Left.C_Cf
            molSYS_VAR.Span_List(j).C_Slab.B_Right.A_Enable = molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable
            molSYS_VAR.Span_List(j).C_Slab.B_Right.B_Hf = molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf
            molSYS_VAR.Span_List(j).C_Slab.B_Right.C_Cf = molSYS_VAR.Span_List(i).C_Slab.B_Right.C_Cf
        Next j
    End Sub

    ''' <summary>
    ''' Does the same copy as the previous handler but over spans 1 through Span_Num, so spans
    ''' before the current one are overwritten too.
    ''' </summary>
    Private Sub butSLB_ApplyToAll_Click(sender As Object, e As RoutedEventArgs)
        Dim i As Integer = _currentSpan
        Dim j As Integer
        For j = 1 To molSYS_VAR.Span_Num
            molSYS_VAR.Span_List(j).C_Slab.A_Left.A_Enable = molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable
            molSYS_VAR.Span_List(j).C_Slab.A_Left.B_Hf = molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf
            molSYS_VAR.Span_List(j).C_Slab.A_Left.C_Cf = molSYS_VAR.Span_List(i).C_Slab.A_Left.C_Cf
            molSYS_VAR.Span_List(j).C_Slab.B_Right.A_Enable = molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable
            molSYS_VAR.Span_List(j).C_Slab.B_Right.B_Hf = molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf
            molSYS_VAR.Span_List(j).C_Slab.B_Right.C_Cf = molSYS_VAR.Span_List(i).C_Slab.B_Right.C_Cf
        Next j
    End Sub

#End Region


#Region "SUP"

    ''' <summary>
    ''' Loads the support at _currentSupport into the support editors, and does nothing when there
    ''' are no spans. Events stay suppressed for the whole fill so the TextChanged handlers below do
    ''' not write the shown values back or redraw.
    ''' </summary>
    Private Sub Return_Support_Info()
        If molSYS_VAR.Span_Num = 0 Then Exit Sub

        _suppressEvents = True
        Dim i As Integer = _currentSupport
        ' ── Noted ──────────────────────────────────────────────────
        lblCurrentSupport.Text = i.ToString()

        ' ── Loai goi ──────────────────────────────────────────────
        Dim typeIdx As Integer = Math.Max(1, molSYS_VAR.Support_List(i).A_Type)
        ' A stored type of 0 or less is shown as the first item. A_Type 0 gives typeIdx 1 and
        ' index 0, while A_Type 3 gives index 2.
        cboSUP_Type.SelectedIndex = typeIdx - 1

        ' ── Section ────────────────────────────────────────────────
        txtSUP_Cx.Text = molSYS_VAR.Support_List(i).B_Section.A_B.ToString()
        ' Dx shows the stored value, so a Dx typed earlier is kept. Changing the width resets Dx
        ' to half the width.
        Dim d As Decimal = molSYS_VAR.Support_List(i).B_Section.C_Dx
        txtSUP_Dx.Text = d.ToString()
        txtSUP_H.Text = molSYS_VAR.Support_List(i).B_Section.B_H.ToString()

        ' ── Stirrup ────────────────────────────────────────────────
        chkSUP_HasTypical.IsChecked = molSYS_VAR.Support_List(i).D_Has_Stirrup_Typical
        txtSUP_Stirrup_Num.Text = molSYS_VAR.Support_List(i).E_Stirrup_Typical_Num.ToString()

        ' ── Ky hieu truc ──────────────────────────────────────────
        txtSUP_Axis_Label.Text = molSYS_VAR.Support_List(i).C_Axis_Label.A_Axis_Label

        _suppressEvents = False
    End Sub

    ''' <summary>
    ''' Stores the selection as a 1-based type, the inverse of the mapping in Return_Support_Info. A
    ''' cleared selection (-1) is ignored.
    ''' </summary>
    Private Sub cboSUP_Type_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If cboSUP_Type.SelectedIndex < 0 Then Exit Sub
        Dim i As Integer = _currentSupport
        molSYS_VAR.Support_List(i).A_Type = cboSUP_Type.SelectedIndex + 1 ' index 0-based -> 1-based
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Only text that parses as Decimal is stored, so partial input such as an empty box changes
    ''' nothing. A width of 300 sets A_B to 300 and C_Dx to 150.
    ''' </summary>
    Private Sub txtSUP_Cx_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim d As Decimal
        If Decimal.TryParse(txtSUP_Cx.Text.Trim(), d) Then
            molSYS_VAR.Support_List(_currentSupport).B_Section.A_B = d
            molSYS_VAR.Support_List(_currentSupport).B_Section.C_Dx = d / 2
            ' Suppression keeps the Dx box update from re-entering txtSUP_Dx_TextChanged while the
            ' model already holds the new Dx.
            _suppressEvents = True
            txtSUP_Dx.Text = (d / 2).ToString()
            _suppressEvents = False
            Draw_Model_Canvas()
        End If
    End Sub

    ''' <summary>
    ''' Stores a typed Dx without redrawing. A later width change overwrites it with half the width.
    ''' </summary>
    Private Sub txtSUP_Dx_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim d As Decimal
        If Decimal.TryParse(txtSUP_Dx.Text.Trim(), d) Then
            molSYS_VAR.Support_List(_currentSupport).B_Section.C_Dx = d
        End If
    End Sub

    Private Sub txtSUP_H_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim d As Decimal
        If Decimal.TryParse(txtSUP_H.Text.Trim(), d) Then
            molSYS_VAR.Support_List(_currentSupport).B_Section.B_H = d
            Draw_Model_Canvas()
        End If
    End Sub

    ''' <summary>
    ''' Saves the check state together with the stirrup count from its text box. Text that does not
    ''' parse stores 0, because TryParse sets its output to 0 on failure.
    ''' </summary>
    Private Sub chkSUP_HasTypical_CheckedChanged(sender As Object, e As RoutedEventArgs)
        If _suppressEvents Then Exit Sub
        molSYS_VAR.Support_List(_currentSupport).D_Has_Stirrup_Typical = chkSUP_HasTypical.IsChecked
        Dim d As Integer = 0
        Integer.TryParse(txtSUP_Stirrup_Num.Text.Trim(), d)
        molSYS_VAR.Support_List(_currentSupport).E_Stirrup_Typical_Num = d
    End Sub

    ''' <summary>
    ''' Any edit, including clearing the box, marks the label as enabled.
    ''' </summary>
    Private Sub txtSUP_Axis_Label_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        molSYS_VAR.Support_List(_currentSupport).C_Axis_Label.A_Axis_Label = txtSUP_Axis_Label.Text.Trim()
        molSYS_VAR.Support_List(_currentSupport).C_Axis_Label.B_Enable = True
    End Sub

    ''' <summary>
    ''' Copies only type, width, height and Dx. Stirrup settings and axis labels of the later
    ''' supports stay as they were.
    ''' </summary>
    Private Sub butSUP_ApplyToAfter_Click(sender As Object, e As RoutedEventArgs)
        ' Copy loai goi va tiet dien goi hien tai cho cac goi tu goi hien tai tro di
        Dim i As Integer = _currentSupport
        For Tag1 As Integer = i To molSYS_VAR.Span_Num ' tong so goi = Span_Num + 1
            molSYS_VAR.Support_List(Tag1).A_Type = molSYS_VAR.Support_List(i).A_Type
            molSYS_VAR.Support_List(Tag1).B_Section.A_B = molSYS_VAR.Support_List(i).B_Section.A_B
            molSYS_VAR.Support_List(Tag1).B_Section.B_H = molSYS_VAR.Support_List(i).B_Section.B_H
            molSYS_VAR.Support_List(Tag1).B_Section.C_Dx = molSYS_VAR.Support_List(i).B_Section.C_Dx
        Next
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Labels supports 0 through Span_Num with consecutive capitals starting at character code 65,
    ''' so support 0 gets A and support 2 gets C. Return_Support_Info then refreshes the label box
    ''' under suppression.
    ''' </summary>
    Private Sub butSUP_AutoLabel_Click(sender As Object, e As RoutedEventArgs)
        Dim Tag1 As Integer
        For Tag1 = 0 To molSYS_VAR.Span_Num
            molSYS_VAR.Support_List(Tag1).C_Axis_Label.A_Axis_Label = Chr(65 + Tag1)
            molSYS_VAR.Support_List(Tag1).C_Axis_Label.B_Enable = True
        Next
        Return_Support_Info()
    End Sub

#End Region


#Region "MBB"

    ''' <summary>
    ''' Resets the main bottom bar editor. Both node combos list supports 0..Span_Num, so a combo
    ''' index equals the support number, and the default range spans the whole beam from 0 to
    ''' Span_Num. The quantity limit and the bar list are rebuilt after suppression ends.
    ''' </summary>
    Private Sub ReList_MBB_All()
        _suppressEvents = True

        Dim Gio_List = Enumerable.Range(0, molSYS_VAR.Span_Num + 1). _
        Select(Function(i) "Gối " & i.ToString()).ToList()
        cboMBB_SNode.ItemsSource = Gio_List
        cboMBB_SNode.SelectedIndex = 0
        cboMBB_ENode.ItemsSource = Gio_List
        cboMBB_ENode.SelectedIndex = molSYS_VAR.Span_Num

        _suppressEvents = False

        ReList_MBB_Quantity_Only()
        ReList_MBB_Bar()

    End Sub

    ''' <summary>
    ''' Limits the quantity combo to the smallest bar capacity over the spans in the chosen node
    ''' range; the range is never empty once i &gt; j holds. For nodes 0→2 the spans are 1 and 2,
    ''' and their smallest E_BarCapacity_ID, clamped into 1.._barMaxQty.Length-1, indexes
    ''' _barMaxQty.
    ''' </summary>
    Private Sub ReList_MBB_Quantity_Only()

        Dim j As Integer = cboMBB_SNode.SelectedIndex
        Dim i As Integer = cboMBB_ENode.SelectedIndex

        If j < 0 OrElse i <= j Then Exit Sub

        ' range
        Dim range_List = Enumerable.Range(j + 1, i - j)
        Dim min_capacity = range_List.Select(Function(n) molSYS_VAR.Span_List(n).E_BarCapacity_ID).DefaultIfEmpty(1).Min()

        min_capacity = Math.Max(1, Math.Min(min_capacity, _barMaxQty.Length - 1))
        Dim maxSlot As Integer = _barMaxQty(min_capacity)

        _suppressEvents = True
        ' The previous choice is kept if it still fits, with 2 as the default when nothing is
        ' selected. A previous 5 with maxSlot 3 selects index 2, which is the item 3.
        Dim selQ As Integer = 2
        If cboMBB_Quantity.SelectedItem IsNot Nothing Then Integer.TryParse(cboMBB_Quantity.SelectedItem.ToString(), selQ)
        cboMBB_Quantity.ItemsSource = Enumerable.Range(1, maxSlot). _
        Select(Function(n) n.ToString()).ToList()
        cboMBB_Quantity.SelectedIndex = Math.Min(Math.Max(0, selQ - 1), maxSlot - 1)
        _suppressEvents = False

    End Sub


    ''' <summary>
    ''' Rebuilds the list from bars 1..Bar_Main_Bottom_Num, so list position p shows bar p+1. Each
    ''' line reads like " 3. Φ16×2  [0→2]", with the label right-aligned to width 2.
    ''' </summary>
    Private Sub ReList_MBB_Bar()
        lstMBB_Bar.ItemsSource = Nothing
        lstMBB_Bar.ItemsSource = Enumerable.Range(1, molSYS_VAR.Bar_Main_Bottom_Num). _
            Select(Function(i) $"{molSYS_VAR.Bar_Main_Bottom_List(i).A_Label,2}. " &
                                $"Φ{molSYS_VAR.Bar_Main_Bottom_List(i).B_Fi}×{molSYS_VAR.Bar_Main_Bottom_List(i).C_Quantity}  " &
                                $"[{molSYS_VAR.Bar_Main_Bottom_List(i).D_SNode}→{molSYS_VAR.Bar_Main_Bottom_List(i).E_ENode}]").ToList()
    End Sub

    Private Sub cboMBB_SNode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents Then Exit Sub
        Draw_Model_Canvas()


    End Sub

    Private Sub cboMBB_ENode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents Then Exit Sub
        If cboMBB_ENode.SelectedIndex < 0 Then Exit Sub
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Loads the selected bar into the editors. This handler has no _suppressEvents guard, so it
    ''' also runs when add and edit set the list selection, refilling the combos from the stored
    ''' bar.
    ''' </summary>
    Private Sub lstMBB_Bar_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim idxVal As Integer = lstMBB_Bar.SelectedIndex
        If idxVal < 0 Then Exit Sub
        Dim vi = idxVal + 1

        _suppressEvents = True
        SelectComboByValue(cboMBB_Fi, molSYS_VAR.Bar_Main_Bottom_List(vi).B_Fi.ToString())

        Dim j As Integer = molSYS_VAR.Bar_Main_Bottom_List(vi).D_SNode
        Dim i As Integer = molSYS_VAR.Bar_Main_Bottom_List(vi).E_ENode

        ' Node numbers are used directly as combo indexes, which matches the 0..Span_Num lists
        ' built by ReList_MBB_All.
        cboMBB_SNode.SelectedIndex = j
        cboMBB_ENode.SelectedIndex = i
        Dim l As Integer = molSYS_VAR.Bar_Main_Bottom_List(vi).C_Quantity
        ' The quantity is selected only if it lies inside the current quantity list; otherwise the
        ' previous selection stays.
        If l - 1 >= 0 AndAlso l - 1 < cboMBB_Quantity.Items.Count Then cboMBB_Quantity.SelectedIndex = l - 1
        _suppressEvents = False

        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Appends a new bar from the editor values once the range passes MBB_NhipHopLe. Adding stops
    ''' once 49 bars exist.
    ''' </summary>
    Private Sub butMBB_Add_Click(sender As Object, e As RoutedEventArgs)
        If molSYS_VAR.Bar_Main_Bottom_Num >= 49 Then Exit Sub
        If cboMBB_Fi.SelectedIndex < 0 Then Exit Sub

        Dim fi As Integer = CInt(cboMBB_Fi.SelectedItem)
        Dim j As Integer = cboMBB_SNode.SelectedIndex ' 0-based
        Dim i As Integer = cboMBB_ENode.SelectedIndex ' 0-based


        If Not MBB_NhipHopLe(j, i, 0, "thêm") Then Exit Sub

        Dim qty As Integer = 1
        ' An empty or unparsable quantity falls back to 1.
        If Not Integer.TryParse(cboMBB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1

        ' ── Them vao list ────────────────────────────────────────────
        molSYS_VAR.Bar_Main_Bottom_Num += 1
        molSYS_VAR.Bar_Main_Bottom_List(molSYS_VAR.Bar_Main_Bottom_Num).A_Label = molSYS_VAR.Bar_Main_Bottom_Num
        molSYS_VAR.Bar_Main_Bottom_List(molSYS_VAR.Bar_Main_Bottom_Num).B_Fi = fi
        molSYS_VAR.Bar_Main_Bottom_List(molSYS_VAR.Bar_Main_Bottom_Num).C_Quantity = qty
        molSYS_VAR.Bar_Main_Bottom_List(molSYS_VAR.Bar_Main_Bottom_Num).D_SNode = j
        molSYS_VAR.Bar_Main_Bottom_List(molSYS_VAR.Bar_Main_Bottom_Num).E_ENode = i

        ReList_MBB_Bar()
        ' Selecting the new last row fires lstMBB_Bar_SelectedIndexChanged, which reloads the
        ' editors from the bar just stored.
        lstMBB_Bar.SelectedIndex = molSYS_VAR.Bar_Main_Bottom_Num - 1
        Draw_Model_Canvas()

        ' ── WORKFLOW: tu dong chuyen SNode->ENode cho bar tiep theo ────────
        ' SNode moi = ENode vua add, ENode moi = SNode+1 (nhip ke tiep)
        Dim ni As Integer = Math.Min(i + 1, molSYS_VAR.Span_Num)
        ' Moves the editor on to the next span for the following bar. With Span_Num 4 and a bar
        ' 0→2, the combos become 2→3. After a bar 3→4, ni is 4, which is not greater than i, so
        ' the combos stay.
        If ni > i Then
            _suppressEvents = True
            cboMBB_SNode.SelectedIndex = i
            cboMBB_ENode.SelectedIndex = ni
            _suppressEvents = False
            Draw_Model_Canvas()
        End If
    End Sub

    ''' <summary>
    ''' Rules A and B for a main bottom bar from node j to node i, shared by add and edit. The bar
    ''' numbered skip (0 when adding) is left out of the overlap test; viec ends the overlap message.
    ''' </summary>
    Private Function MBB_NhipHopLe(j As Integer, i As Integer, skip As Integer, viec As String) As Boolean
        ' ── RULE A: ENode phai lon hon SNode ────────────────────────────────
        If i <= j Then
            ' Rule A refuses both zero-length and reversed ranges, such as 2→2 or 3→1.
            MessageBox.Show("Gối cuối phải lớn hơn gối đầu.", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return False
        End If

        ' ── RULE B: Canh norlazo trung thep dau co trong cung khoang ───────────
        ' Two node ranges share at least one span exactly when SNode < i and ENode > j. Bars may
        ' only touch at a support. With an existing bar 0→2, a new bar 2→3 is accepted because 2 >
        ' 2 fails, and a new bar 1→3 is refused.
        For k As Integer = 1 To molSYS_VAR.Bar_Main_Bottom_Num
            ' When adding, skip is 0, which matches no bar because bars are numbered from 1.
            If k = skip Then Continue For
            With molSYS_VAR.Bar_Main_Bottom_List(k)
                If .D_SNode < i AndAlso .E_ENode > j Then
                    MessageBox.Show($"Nhịp {j + 1}→{i} đã có thép chính đáy (Φ{.B_Fi}×{.C_Quantity}). Xóa hoặc điều chỉnh nhịp trước khi {viec}.",
                                    "Trùng thép đáy", MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return False
                End If
            End With
        Next
        Return True
    End Function

    Private Sub butMBB_AddReActive_Click(sender As Object, e As RoutedEventArgs)
        ReList_MBB_All()
    End Sub

    ''' <summary>
    ''' Overwrites the selected bar in place, so its label and position stay. The overlap test
    ''' ignores this bar through skip = vi.
    ''' </summary>
    Private Sub butMBB_Mod_Click(sender As Object, e As RoutedEventArgs)
        Dim idx As Integer = lstMBB_Bar.SelectedIndex
        If idx < 0 OrElse cboMBB_Fi.SelectedIndex < 0 Then Exit Sub
        Dim vi As Integer = idx + 1

        Dim j As Integer = cboMBB_SNode.SelectedIndex
        Dim i As Integer = cboMBB_ENode.SelectedIndex
        ' The bar being edited is left out of the overlap test.
        If Not MBB_NhipHopLe(j, i, vi, "sửa") Then Exit Sub

        molSYS_VAR.Bar_Main_Bottom_List(vi).B_Fi = CInt(cboMBB_Fi.SelectedItem)
        molSYS_VAR.Bar_Main_Bottom_List(vi).D_SNode = cboMBB_SNode.SelectedIndex
        molSYS_VAR.Bar_Main_Bottom_List(vi).E_ENode = cboMBB_ENode.SelectedIndex

        Dim qty As Integer = 1
        If Not Integer.TryParse(cboMBB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
        molSYS_VAR.Bar_Main_Bottom_List(vi).C_Quantity = qty

        ReList_MBB_Bar()
        ' Reselecting the row fires the list handler, which reloads the editors from the edited
        ' bar.
        lstMBB_Bar.SelectedIndex = idx
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Removes the selected bar by shifting each later entry down one slot and renumbering its
    ''' label to the new slot, so labels keep matching positions 1..Bar_Main_Bottom_Num. Deleting
    ''' bar 2 of 4 moves bars 3 and 4 into slots 2 and 3.
    ''' </summary>
    Private Sub butMBB_Del_Click(sender As Object, e As RoutedEventArgs)
        Dim idx As Integer = lstMBB_Bar.SelectedIndex
        If idx < 0 Then Exit Sub
        Dim vi As Integer = idx + 1

        ' Dich chuyen cac phan tu sau
        For k As Integer = vi To molSYS_VAR.Bar_Main_Bottom_Num - 1
            molSYS_VAR.Bar_Main_Bottom_List(k) = molSYS_VAR.Bar_Main_Bottom_List(k + 1)
            molSYS_VAR.Bar_Main_Bottom_List(k).A_Label = k
        Next
        molSYS_VAR.Bar_Main_Bottom_Num -= 1

        ReList_MBB_Bar()
        ' ReList_MBB_All also resets the node range to the full beam.
        ReList_MBB_All()
        Draw_Model_Canvas()
    End Sub

    Private Sub butMBB_Clear_Click(sender As Object, e As RoutedEventArgs)
        ' Only the count is reset. The loops here run from 1 to the count, so old entries are no
        ' longer read.
        molSYS_VAR.Bar_Main_Bottom_Num = 0
        ReList_MBB_Bar()
        Draw_Model_Canvas()
    End Sub

#End Region


#Region "ABB"

    ' ── Capacity API ─────────────────────────────────────────────────────────
    ' GetSpanCapacity  : sức chứa tổng của nhịp
    ' GetMBBQtyOnSpan  : số bar chính-đáy đã chiếm trên nhịp này
    ' ─────────────────────────────────────────────────────────────────────────

    Private Function GetSpanCapacity(spanIdx As Integer) As Integer
        ' A span index outside 1..Span_Num gets a fixed capacity of 3. Otherwise the span's
        ' E_BarCapacity_ID is clamped to 1.._barMaxQty.Length-1 before indexing _barMaxQty, the
        ' same clamp used in ReList_MBB_Quantity_Only.
        If spanIdx < 1 OrElse spanIdx > molSYS_VAR.Span_Num Then Return 3
        Dim ci As Integer = Math.Max(1, Math.Min(molSYS_VAR.Span_List(spanIdx).E_BarCapacity_ID, _barMaxQty.Length - 1))
        Return _barMaxQty(ci)
    End Function

    ''' <summary>
    ''' Returns the quantity of the first main bottom bar whose node range covers the span. Add and
    ''' edit refuse overlapping bars, so a span entered here is covered by at most one. A bar 0→2
    ''' covers spans 1 and 2 but not span 3.
    ''' </summary>
    Private Function GetMBBQtyOnSpan(spanIdx As Integer) As Integer
        ' Dung physical: bar SNode < spanIdx <= ENode
        Dim k As Integer
        For k = 1 To molSYS_VAR.Bar_Main_Bottom_Num
            With molSYS_VAR.Bar_Main_Bottom_List(k)
                If .D_SNode < spanIdx AndAlso .E_ENode >= spanIdx Then Return .C_Quantity
            End With
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Applies the same coverage test as GetMBBQtyOnSpan, but to Bar_Main_Top_List.
    ''' </summary>
    Private Function GetMTBQtyOnSpan(spanIdx As Integer) As Integer
        ' Dung physical: bar SNode < spanIdx <= ENode
        Dim k As Integer
        For k = 1 To molSYS_VAR.Bar_Main_Top_Num
            With molSYS_VAR.Bar_Main_Top_List(k)
                If .D_SNode < spanIdx AndAlso .E_ENode >= spanIdx Then Return .C_Quantity
            End With
        Next
        Return 0
    End Function

    ' Tinh max qty cho ABB dua theo capacity con lai
    ' Neu chon tang Noi Dinh va vung bi chiem -> max = capacity con lai (min 1)
    Private Sub ReList_ABB_Quantity_Only()
        ' The limit depends on capacity only when the first location item is chosen and the range
        ' is valid. It is then the smallest free capacity over spans j+1..i, where free is
        ' capacity minus the main bottom quantity, floored at 0. Capacities 4 and 4 with main bars
        ' of 3 and 2 give free 1 and 2, so at most 1. A fully occupied span still allows 1, and
        ' every other case allows 20.
        Dim j As Integer = cboABB_SNode.SelectedIndex
        Dim i As Integer = cboABB_ENode.SelectedIndex
        Dim locI As Integer = cboABB_Loc.SelectedIndex + 1

        Dim maxSlot As Integer = 20
        If locI = 1 AndAlso j >= 0 AndAlso i > j Then
            Dim minFree As Integer = Integer.MaxValue
            ' Kiem tra toi da (capacity - MBB) tren moi nhip con bar chiem
            Dim k As Integer
            For k = j + 1 To i
                Dim free As Integer = Math.Max(0, GetSpanCapacity(k) - GetMBBQtyOnSpan(k))
                If free < minFree Then minFree = free
            Next
            maxSlot = If(minFree = Integer.MaxValue OrElse minFree = 0, 1, minFree)
        End If

        _suppressEvents = True
        ' The previous quantity is kept but clamped to the new limit, with 1 as the default.
        Dim selQ As Integer = 1
        If cboABB_Quantity.SelectedItem IsNot Nothing Then Integer.TryParse(cboABB_Quantity.SelectedItem.ToString(), selQ)
        cboABB_Quantity.ItemsSource = Enumerable.Range(1, maxSlot). _
            Select(Function(n) n.ToString()).ToList()
        cboABB_Quantity.SelectedIndex = Math.Min(Math.Max(0, selQ - 1), maxSlot - 1)
        _suppressEvents = False
    End Sub

    ' Tinh max qty cho ATB dua theo capacity con lai
    Private Sub ReList_ATB_Quantity_Only()
        ' Mirrors ReList_ABB_Quantity_Only for the ATB combos, but subtracts the main top bar
        ' quantity from each span's capacity.
        Dim j As Integer = cboATB_SNode.SelectedIndex
        Dim i As Integer = cboATB_ENode.SelectedIndex
        Dim locI As Integer = cboATB_Loc.SelectedIndex + 1

        Dim maxSlot As Integer = 20
        If locI = 1 AndAlso j >= 0 AndAlso i > j Then
            Dim minFree As Integer = Integer.MaxValue
            Dim k As Integer
            For k = j + 1 To i
                Dim free As Integer = Math.Max(0, GetSpanCapacity(k) - GetMTBQtyOnSpan(k))
                If free < minFree Then minFree = free
            Next
            maxSlot = If(minFree = Integer.MaxValue OrElse minFree = 0, 1, minFree)
        End If

        _suppressEvents = True
        Dim selQ As Integer = 1
        If cboATB_Quantity.SelectedItem IsNot Nothing Then Integer.TryParse(cboATB_Quantity.SelectedItem.ToString(), selQ)
        cboATB_Quantity.ItemsSource = Enumerable.Range(1, maxSlot). _
            Select(Function(n) n.ToString()).ToList()
        cboATB_Quantity.SelectedIndex = Math.Min(Math.Max(0, selQ - 1), maxSlot - 1)
        _suppressEvents = False
    End Sub

    ''' <summary>
    ''' Unlike ReList_MBB_All, the default range is a single span, 0→1, or 0→0 when only one support
    ''' exists. The quantity limit is then computed for that range.
    ''' </summary>
    Private Sub ReList_ABB_All()
        _suppressEvents = True

        Dim Gio_List = Enumerable.Range(0, molSYS_VAR.Span_Num + 1). _
            Select(Function(i) "Gối " & i.ToString()).ToList()
        cboABB_SNode.ItemsSource = Gio_List
        cboABB_SNode.SelectedIndex = 0
        cboABB_ENode.ItemsSource = Gio_List
        cboABB_ENode.SelectedIndex = If(Gio_List.Count > 1, 1, 0)

        _suppressEvents = False

        ReList_ABB_Quantity_Only()
        ReList_ABB_Bar()
    End Sub

    ''' <summary>
    ''' Rebuilds the ABB list from entries 1..Bar_Add_Bottom_Num, showing label, diameter×quantity,
    ''' location, and both end nodes with their end types.
    ''' </summary>
    Private Sub ReList_ABB_Bar()
        lstABB_Bar.ItemsSource = Nothing
        lstABB_Bar.ItemsSource = Enumerable.Range(1, molSYS_VAR.Bar_Add_Bottom_Num). _
        Select(Function(i) $"{molSYS_VAR.Bar_Add_Bottom_List(i).A_Label,2}. " &
                                $"Φ{molSYS_VAR.Bar_Add_Bottom_List(i).B_Fi}×{molSYS_VAR.Bar_Add_Bottom_List(i).C_Quantity} " &
                                $"L{molSYS_VAR.Bar_Add_Bottom_List(i).D_Loc} " &
                                $"[{molSYS_VAR.Bar_Add_Bottom_List(i).E_SNode}({molSYS_VAR.Bar_Add_Bottom_List(i).F_SType})" &
                                $"→{molSYS_VAR.Bar_Add_Bottom_List(i).G_ENode}({molSYS_VAR.Bar_Add_Bottom_List(i).H_EType})]").ToList()

    End Sub

    ''' <summary>
    ''' Node changes recompute the quantity limit before redrawing. These handlers stay idle while
    ''' SYS_Load_File_Status is set.
    ''' </summary>
    Private Sub cboABB_SNode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        ReList_ABB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    Private Sub cboABB_ENode_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        ' ReList lai qty max khi thay doi pham vi nhip (Noi Dinh capacity theo khoang)
        ReList_ABB_Quantity_Only()
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' Only redraws, because ReList_ABB_Quantity_Only does not read the end types.
    ''' </summary>
    Private Sub cboABB_SType_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()

    End Sub

    Private Sub cboABB_EType_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Draw_Model_Canvas()

    End Sub

    ''' <summary>
    ''' Location changes switch between the capacity-based limit and the fixed 20 in
    ''' ReList_ABB_Quantity_Only.
    ''' </summary>
    Private Sub cboABB_Loc_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        ' Khi Loc == 1 (Noi Dinh), max qty phu thuoc capacity con lai cua nhip
        ReList_ABB_Quantity_Only()
        Draw_Model_Canvas()

    End Sub

#End Region

End Class

End Namespace
