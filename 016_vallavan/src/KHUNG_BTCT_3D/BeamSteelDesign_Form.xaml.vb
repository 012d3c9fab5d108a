' Handles the events of the beam reinforcement window for four kinds of data: additional top bars,
' per-span stirrups, sub-points on a span, and general beam information. It also provides helpers
' that compute node and support-face positions. Handlers read the controls, write into the shared
' molSYS_VAR arrays, then rebuild the affected list (ReList_*) and call Draw_Model_Canvas. These
' arrays are 1-based and each has a separate count field. Return_* methods push stored values back
' into the controls while _suppressEvents is True, so the change handlers that test that flag do
' not write those values straight back. _currentSpan selects which span's stirrup and sub-point
' data is read or written.
Imports System.Windows
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D

    Partial Public Class BeamSteelDesignForm
        Inherits Window

#Region "TOP REBAR — Add / Modify / Delete / Clear"

        ''' <summary>
        ''' Adds a bar at slot Bar_Add_Top_Num + 1, since the list is 1-based and the count marks
        ''' the last used slot. It refuses silently once the count reaches 49 or when no diameter is
        ''' chosen. Node values are combo indexes, so node 0 is the first support. Equal start and
        ''' end nodes mean a bar at a single support; different nodes mean a bar along the spans
        ''' between them.
        ''' </summary>
        Private Sub butATB_Add_Click(sender As Object, e As RoutedEventArgs)
            If molSYS_VAR.Bar_Add_Top_Num >= 49 OrElse cboATB_Fi.SelectedIndex < 0 Then Return

            Dim fi As Integer = CInt(cboATB_Fi.SelectedItem)
            ' When TryParse fails it leaves qty at 0, so the explicit reset is what makes a
            ' missing or non-numeric quantity fall back to 1.
            Dim qty As Integer = 1 : If Not Integer.TryParse(cboATB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
            Dim sNode As Integer = cboATB_SNode.SelectedIndex
            Dim eNode As Integer = cboATB_ENode.SelectedIndex
            ' Layers are stored 1-based, so the first combo entry is layer 1.
            Dim loc As Integer = cboATB_Loc.SelectedIndex + 1

            ' ── Duplicate / conflict check ────────────────────────────────────────
            ' Rule A: a support-only entry at the same node and layer is a duplicate.
            ' Rule B: a span entry overlapping an existing span entry on the same
            '         layer is blocked.
            For i As Integer = 1 To molSYS_VAR.Bar_Add_Top_Num
                Dim bar = molSYS_VAR.Bar_Add_Top_List(i)

                ' A zero-length range (start node = end node) marks a support-only bar; both the
                ' new and the existing entry are classified this way before the rules are applied.
                Dim isNewGoi As Boolean = (sNode = eNode)
                Dim isExGoi As Boolean = (bar.E_SNode = bar.G_ENode)

                ' Rule A  (duplicate)
                If isNewGoi AndAlso isExGoi AndAlso
                   bar.E_SNode = sNode AndAlso bar.D_Loc = loc Then
                    ' Warns with the existing bar's diameter and count and aborts, leaving the
                    ' list untouched.
                    MessageBox.Show(
                        $"Đã có thép mũ bổ sung tại Gối {sNode} (Φ{bar.B_Fi}×{bar.C_Quantity}). " &
                        "Xóa trước khi thêm.",
                        "Trùng thép mũ bổ sung",
                        MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return
                End If

                ' Rule B  (block: overlapping spans on the same layer)
                If Not isNewGoi AndAlso Not isExGoi AndAlso
                   bar.D_Loc = loc AndAlso bar.E_SNode < eNode AndAlso bar.G_ENode > sNode Then
                    ' Overlap means the node ranges intersect as open intervals. An existing 1→3
                    ' and a new 2→4 give 1 < 4 and 3 > 2, so they are blocked. An existing 1→2 and
                    ' a new 2→4 only share node 2 (2 < 2 is false), so they are allowed. The
                    ' message shows sNode + 1 as the first span.
                    MessageBox.Show(
                        $"Nhịp {sNode + 1}→{eNode} đã có thép mũ bổ sung " &
                        $"lớp {loc} (Φ{bar.B_Fi}×{bar.C_Quantity}). " &
                        "Xóa hoặc điều chỉnh nhịp trước khi thêm.",
                        "Trùng thép mũ bổ sung",
                        MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return
                End If
            Next

            ' The count is raised first so the With block targets the new slot, and A_Label equals
            ' the slot position, matching the renumbering done on delete.
            molSYS_VAR.Bar_Add_Top_Num += 1
            With molSYS_VAR.Bar_Add_Top_List(molSYS_VAR.Bar_Add_Top_Num)
                .A_Label = molSYS_VAR.Bar_Add_Top_Num
                .B_Fi = fi
                .C_Quantity = qty
                .D_Loc = cboATB_Loc.SelectedIndex + 1
                .E_SNode = cboATB_SNode.SelectedIndex
                .F_SType = cboATB_SType.SelectedIndex + 1
                .G_ENode = cboATB_ENode.SelectedIndex
                .H_EType = cboATB_EType.SelectedIndex + 1
            End With

            ' The list is rebuilt before drawing so the list and the canvas both show the new bar.
            ReList_ATB_Bar()
            Draw_Model_Canvas()

            ' Move the selection on to the next node, clamped to the last support.
            Dim prevEN As Integer = cboATB_ENode.SelectedIndex
            ' Advances to the next node, capped at Span_Num. With Span_Num = 3 and end node 1,
            ' both node combos move to node 2. With end node already 3, newEN stays 3 and nothing
            ' moves.
            Dim newEN As Integer = Math.Min(prevEN + 1, molSYS_VAR.Span_Num)
            If newEN > prevEN Then
                ' Events are suppressed while the four combos change together, so their handlers
                ' do not react to half-updated states. The default type functions return 1-based
                ' codes, hence the - 1.
                _suppressEvents = True
                cboATB_SNode.SelectedIndex = newEN
                cboATB_ENode.SelectedIndex = newEN
                cboATB_SType.SelectedIndex = GetATBDefaultSType(newEN) - 1
                cboATB_EType.SelectedIndex = GetATBDefaultEType(newEN) - 1
                _suppressEvents = False
                ReList_ATB_Quantity_Only()
                Draw_Model_Canvas()
            End If
        End Sub

        Private Sub butATB_AddReActive_Click(sender As Object, e As RoutedEventArgs)
            ReList_ATB_All()
        End Sub

        ''' <summary>
        ''' Overwrites the selected bar in place. List index idx maps to array slot idx + 1, and
        ''' A_Label is left as it was.
        ''' </summary>
        Private Sub butATB_Mod_Click(sender As Object, e As RoutedEventArgs)
            Dim idx As Integer = lstATB_Bar.SelectedIndex
            If idx < 0 OrElse cboATB_Fi.SelectedIndex < 0 Then Return
            Dim iID As Integer = idx + 1
            Dim qty As Integer = 1 : If Not Integer.TryParse(cboATB_Quantity.SelectedItem?.ToString(), qty) Then qty = 1
            With molSYS_VAR.Bar_Add_Top_List(iID)
                .B_Fi = CInt(cboATB_Fi.SelectedItem)
                .D_Loc = cboATB_Loc.SelectedIndex + 1
                .E_SNode = cboATB_SNode.SelectedIndex
                .F_SType = cboATB_SType.SelectedIndex + 1
                .G_ENode = cboATB_ENode.SelectedIndex
                .H_EType = cboATB_EType.SelectedIndex + 1
                .C_Quantity = qty
            End With
            ' Restores the selection after relisting so the edited entry stays highlighted.
            ReList_ATB_Bar() : lstATB_Bar.SelectedIndex = idx
            Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Shifts every later bar down one slot and relabels it with its new position, then lowers
        ''' the count. Deleting the 2nd of 4 bars moves slots 3 and 4 to slots 2 and 3, labelled 2
        ''' and 3, and the count becomes 3.
        ''' </summary>
        Private Sub butATB_Del_Click(sender As Object, e As RoutedEventArgs)
            Dim idx As Integer = lstATB_Bar.SelectedIndex
            If idx < 0 Then Return
            Dim iID As Integer = idx + 1
            For i As Integer = iID To molSYS_VAR.Bar_Add_Top_Num - 1
                molSYS_VAR.Bar_Add_Top_List(i) = molSYS_VAR.Bar_Add_Top_List(i + 1)
                molSYS_VAR.Bar_Add_Top_List(i).A_Label = i
            Next
            molSYS_VAR.Bar_Add_Top_Num -= 1
            ReList_ATB_Bar()
            Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Only the count is reset; anything reading up to Bar_Add_Top_Num then sees an empty list.
        ''' </summary>
        Private Sub butATB_Clear_Click(sender As Object, e As RoutedEventArgs)
            molSYS_VAR.Bar_Add_Top_Num = 0
            ReList_ATB_Bar()
            Draw_Model_Canvas()
        End Sub

#End Region

#Region "STIRRUP"

        ''' <summary>
        ''' Shows the stirrup settings of _currentSpan and does nothing when there are no spans.
        ''' Stored codes are 1-based, so each combo index is the code minus 1. Events stay
        ''' suppressed so the change handlers do not write these values back.
        ''' </summary>
        Private Sub Return_Stirrup_Info()
            If molSYS_VAR.Span_Num = 0 Then Return
            _suppressEvents = True
            Dim iID As Integer = _currentSpan
            lblSTI_CurrentSpan.Text = "Nhịp " & iID.ToString()
            SelectComboByValue(cboSTI_Fi, molSYS_VAR.Stirrup_List(iID).B_Fi.ToString())

            ' Clamp so SelectedIndex stays >= 0.
            Dim distrIdx As Integer = Math.Max(0, CInt(molSYS_VAR.Stirrup_List(iID).C_Distr_Type) - 1)
            cboSTI_Distr_Type.SelectedIndex = distrIdx

            txtSTI_A1.Text = molSYS_VAR.Stirrup_List(iID).D_A1.ToString()
            txtSTI_A2.Text = molSYS_VAR.Stirrup_List(iID).E_A2.ToString()

            ' An unset type (0) falls back to the last entry (single stirrup).
            Dim typeIdx As Integer = CInt(molSYS_VAR.Stirrup_List(iID).F_Type_ID) - 1
            If typeIdx < 0 Then typeIdx = 4
            cboSTI_Type.SelectedIndex = typeIdx
            _suppressEvents = False
            ' Called after the flag is cleared because it reads the combo indexes that were just
            ' set.
            Update_STI_Display()
        End Sub

        ''' <summary>
        ''' Derives the info texts from the combo indexes alone. Distribution index 0 hides the A2
        ''' label and box; any other index shows them.
        ''' </summary>
        Private Sub Update_STI_Display()
            ' Distr info
            Dim dt As Integer = cboSTI_Distr_Type.SelectedIndex
            txtSTI_DistrTypeInfo.Text = If(dt = 0, "Đều", "1/4 L")
            lblSTI_A2.Visibility = If(dt = 0, Visibility.Collapsed, Visibility.Visible)
            txtSTI_A2.Visibility = If(dt = 0, Visibility.Collapsed, Visibility.Visible)

            ' Type info
            Dim typeNames As String() = {"Đai Kép", "Đơn+Kép", "Kép+Đơn", "Đơn+Kép+Đơn", "Đai Đơn"}
            Dim tt As Integer = cboSTI_Type.SelectedIndex
            txtSTI_TypeInfo.Text = If(tt >= 0 AndAlso tt < typeNames.Length, typeNames(tt), "")
        End Sub

        ''' <summary>
        ''' Each stirrup change handler writes one field of Stirrup_List(_currentSpan). It is
        ''' skipped while values are being loaded into the controls, while a file is loading, or
        ''' when nothing is selected.
        ''' </summary>
        Private Sub cboSTI_Fi_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            If cboSTI_Fi.SelectedIndex < 0 Then Return
            molSYS_VAR.Stirrup_List(_currentSpan).B_Fi = CInt(cboSTI_Fi.SelectedItem)
        End Sub

        Private Sub cboSTI_Distr_Type_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            If cboSTI_Distr_Type.SelectedIndex < 0 Then Return
            ' Storing index + 1 keeps the 1-based code that Return_Stirrup_Info later turns back
            ' into an index.
            molSYS_VAR.Stirrup_List(_currentSpan).C_Distr_Type = cboSTI_Distr_Type.SelectedIndex + 1
            Update_STI_Display()
        End Sub

        Private Sub txtSTI_A1_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            ' Unparseable text, such as a half-typed number, leaves the stored A1 unchanged
            ' instead of writing 0.
            Dim v As Decimal = 0 : If Decimal.TryParse(txtSTI_A1.Text.Trim, v) Then molSYS_VAR.Stirrup_List(_currentSpan).D_A1 = v
        End Sub

        Private Sub txtSTI_A2_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal = 0 : If Decimal.TryParse(txtSTI_A2.Text.Trim, v) Then molSYS_VAR.Stirrup_List(_currentSpan).E_A2 = v
        End Sub

        Private Sub cboSTI_Type_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            If cboSTI_Type.SelectedIndex < 0 Then Return
            molSYS_VAR.Stirrup_List(_currentSpan).F_Type_ID = cboSTI_Type.SelectedIndex + 1
            Update_STI_Display()
        End Sub

        ''' <summary>
        ''' Copies the current span's five stirrup fields to every span from the current one through
        ''' Span_Num; the first iteration copies the span onto itself. The controls are not
        ''' refreshed.
        ''' </summary>
        Private Sub butSTI_ApplyToAfter_Click(sender As Object, e As RoutedEventArgs)
            Dim cur As Integer = _currentSpan
            For i As Integer = cur To molSYS_VAR.Span_Num
                molSYS_VAR.Stirrup_List(i).B_Fi = molSYS_VAR.Stirrup_List(cur).B_Fi
                molSYS_VAR.Stirrup_List(i).C_Distr_Type = molSYS_VAR.Stirrup_List(cur).C_Distr_Type
                molSYS_VAR.Stirrup_List(i).D_A1 = molSYS_VAR.Stirrup_List(cur).D_A1
                molSYS_VAR.Stirrup_List(i).E_A2 = molSYS_VAR.Stirrup_List(cur).E_A2
                molSYS_VAR.Stirrup_List(i).F_Type_ID = molSYS_VAR.Stirrup_List(cur).F_Type_ID
            Next
        End Sub

        ''' <summary>
        ''' Same copy as above, but to spans 1 through Span_Num, so spans before the current one are
        ''' overwritten too.
        ''' </summary>
        Private Sub butSTI_ApplyToAll_Click(sender As Object, e As RoutedEventArgs)
            Dim cur As Integer = _currentSpan
            For i As Integer = 1 To molSYS_VAR.Span_Num
                molSYS_VAR.Stirrup_List(i).B_Fi = molSYS_VAR.Stirrup_List(cur).B_Fi
                molSYS_VAR.Stirrup_List(i).C_Distr_Type = molSYS_VAR.Stirrup_List(cur).C_Distr_Type
                molSYS_VAR.Stirrup_List(i).D_A1 = molSYS_VAR.Stirrup_List(cur).D_A1
                molSYS_VAR.Stirrup_List(i).E_A2 = molSYS_VAR.Stirrup_List(cur).E_A2
                molSYS_VAR.Stirrup_List(i).F_Type_ID = molSYS_VAR.Stirrup_List(cur).F_Type_ID
            Next
        End Sub

#End Region

#Region "SUBPOINT"

        ''' <summary>
        ''' Resets the sub-point inputs to defaults (type 1 checked, reinforcement group hidden)
        ''' instead of loading stored data; stored sub-points reach the controls through the list
        ''' selection.
        ''' </summary>
        Private Sub Return_SubPoint_Info()
            _suppressEvents = True
            lblSUB_CurrentSpan.Text = "Nhịp " & _currentSpan.ToString()
            chkSUB_Type_Beam.IsChecked = True : chkSUB_Type_Pilar.IsChecked = False
            chkSUB_HasTypical.IsChecked = False : grpSUB_Gia_cuong.Visibility = Visibility.Collapsed
            _suppressEvents = False
        End Sub

        ''' <summary>
        ''' Clears ItemsSource before assigning the rebuilt list. Each line shows the 1-based index,
        ''' a type label (A_Type 1 or anything else), and X. A count of 0 gives Range(1, 0), which
        ''' is an empty list.
        ''' </summary>
        Private Sub ReList_SubPoint()
            lstSUB.ItemsSource = Nothing
            Dim j As Integer = molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num
            lstSUB.ItemsSource = Enumerable.Range(1, j).Select(Function(idx) $"{idx}. {If(molSYS_VAR.SubPoint_List(_currentSpan, idx).A_Type = 1, "Dầm phụ", "Cột")} X={molSYS_VAR.SubPoint_List(_currentSpan, idx).B_X}").ToList()
        End Sub

        ''' <summary>
        ''' The two type checkboxes are kept mutually exclusive; clicking either one sets the other
        ''' to its opposite.
        ''' </summary>
        Private Sub chkSUB_Type_Beam_Click(sender As Object, e As RoutedEventArgs)
            chkSUB_Type_Pilar.IsChecked = Not chkSUB_Type_Beam.IsChecked
        End Sub

        Private Sub chkSUB_Type_Pilar_Click(sender As Object, e As RoutedEventArgs)
            chkSUB_Type_Beam.IsChecked = Not chkSUB_Type_Pilar.IsChecked
        End Sub

        Private Sub chkSUB_HasTypical_CheckedChanged(sender As Object, e As RoutedEventArgs)
            ' Returns early if the event fires before the group box has been created.
            If grpSUB_Gia_cuong Is Nothing Then Return
            grpSUB_Gia_cuong.Visibility = If(chkSUB_HasTypical.IsChecked, Visibility.Visible, Visibility.Collapsed)
        End Sub

        ''' <summary>
        ''' The stirrup option hides the bar-diameter label and combo; the Hungbar option below
        ''' shows them again.
        ''' </summary>
        Private Sub chkSUB_Type_Stirrup_Click(sender As Object, e As RoutedEventArgs)
            lblSUB_BarNum.Text = "Số lượng đai:" : lblSUB_BarFi.Visibility = Visibility.Collapsed : cboSUB_Bar_Fi.Visibility = Visibility.Collapsed
        End Sub

        Private Sub chkSUB_Type_Hungbar_Click(sender As Object, e As RoutedEventArgs)
            lblSUB_BarNum.Text = "Số lượng cốt treo:" : lblSUB_BarFi.Visibility = Visibility.Visible : cboSUB_Bar_Fi.Visibility = Visibility.Visible
        End Sub

        ''' <summary>
        ''' Only validates and never stores X; storing happens in the Add and Mod buttons. With a
        ''' span length of 6000, X = 6000 or X = 0 warns, while X = 5999 passes.
        ''' </summary>
        Private Sub txtSUB_X_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            If molSYS_VAR.Span_List Is Nothing OrElse _currentSpan < 0 OrElse _currentSpan >= molSYS_VAR.Span_List.Count Then Return
            Dim x As Decimal : If Not Decimal.TryParse(txtSUB_X.Text.Trim, x) Then Return
            Dim spanLen As Decimal = molSYS_VAR.Span_List(_currentSpan).A_Lenght
            ' A span with no positive length has no valid range, so nothing is checked.
            If spanLen <= 0 Then Return
            If x <= 0 OrElse x >= spanLen Then
                MessageBox.Show("X phải trong khoảng 0 < X < " & spanLen.ToString() & " (chiều dài nhịp).",
                                "Giá trị không hợp lệ", MessageBoxButton.OK, MessageBoxImage.Warning)
            End If
        End Sub

        ''' <summary>
        ''' A positive Cx sets Dx to half of it, for example 300 gives 150. The flag is set around
        ''' that write so Dx's own change handling does not react.
        ''' </summary>
        Private Sub txtSUB_Cx_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            ' Guards against the handler running before the Dx box exists.
            If txtSUB_Dx Is Nothing Then Return
            Dim cx As Decimal
            If Not Decimal.TryParse(txtSUB_Cx.Text.Trim, cx) Then Return
            If cx <= 0 Then
                MessageBox.Show("Cx phải lớn hơn 0.", "Giá trị không hợp lệ", MessageBoxButton.OK, MessageBoxImage.Warning)
            Else
                _suppressEvents = True : txtSUB_Dx.Text = (cx / 2D).ToString() : _suppressEvents = False
            End If
        End Sub

        ''' <summary>
        ''' Only warns on a non-positive H; the value is read again when Add or Mod is clicked.
        ''' </summary>
        Private Sub txtSUB_H_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim h As Decimal : If Not Decimal.TryParse(txtSUB_H.Text.Trim, h) Then Return
            If h <= 0 Then MessageBox.Show("H phải lớn hơn 0.", "Giá trị không hợp lệ", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Sub

        ''' <summary>
        ''' Loads the selected sub-point into the controls. When nothing is selected the index is
        ''' -1, iID becomes 0, and the method returns.
        ''' </summary>
        Private Sub lstSUB_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
            Dim iID As Integer = lstSUB.SelectedIndex + 1 : If iID <= 0 Then Return
            With molSYS_VAR.SubPoint_List(_currentSpan, iID)
                _suppressEvents = True
                chkSUB_Type_Beam.IsChecked = (.A_Type = 1) : chkSUB_Type_Pilar.IsChecked = (.A_Type = 2)
                txtSUB_X.Text = .B_X.ToString()
                txtSUB_Cx.Text = .C_Section.A_B.ToString() : txtSUB_Dx.Text = .C_Section.C_Dx.ToString() : txtSUB_H.Text = .C_Section.B_H.ToString()
                chkSUB_HasTypical.IsChecked = .D_Has_Typical : grpSUB_Gia_cuong.Visibility = If(.D_Has_Typical, Visibility.Visible, Visibility.Collapsed)
                chkSUB_Type_Stirrup.IsChecked = (.E_Typical_Type = 1) : chkSUB_Type_Hungbar.IsChecked = (.E_Typical_Type = 2)
                txtSUB_Bar_Num.Text = .F_Bar_Num.ToString() : SelectComboByValue(cboSUB_Bar_Fi, .G_Bar_Fi.ToString())
                _suppressEvents = False
            End With
        End Sub

        ''' <summary>
        ''' A span holds at most 9 sub-points. Failed parses fall back to X 0, Cx 200 and H 300,
        ''' with Dx defaulting to half of the Cx already read. Empty Cx and Dx therefore give 200
        ''' and 100.
        ''' </summary>
        Private Sub butSUB_Add_Click(sender As Object, e As RoutedEventArgs)
            Dim j As Integer = molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num : If j >= 9 Then Return
            Dim x As Decimal = 0 : Decimal.TryParse(txtSUB_X.Text.Trim, x)
            Dim cx As Decimal = 200 : If Not Decimal.TryParse(txtSUB_Cx.Text.Trim, cx) Then cx = 200
            Dim dx As Decimal = cx / 2 : If Not Decimal.TryParse(txtSUB_Dx.Text.Trim, dx) Then dx = cx / 2
            Dim h As Decimal = 300 : If Not Decimal.TryParse(txtSUB_H.Text.Trim, h) Then h = 300
            j += 1 : molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num = j
            With molSYS_VAR.SubPoint_List(_currentSpan, j)
                ' A_Type is 1 when the beam checkbox is checked and 2 otherwise, which matches the
                ' codes ReList_SubPoint and the selection handler test.
                .A_Type = If(chkSUB_Type_Beam.IsChecked, 1, 2) : .B_X = x
                .C_Section.A_B = cx : .C_Section.C_Dx = dx : .C_Section.B_H = h
                .D_Has_Typical = CBool(chkSUB_HasTypical.IsChecked)
                ' The reinforcement fields are written only when the option is checked; otherwise
                ' the slot keeps whatever values it already held.
                If .D_Has_Typical Then
                    .E_Typical_Type = If(chkSUB_Type_Stirrup.IsChecked, 1, 2) : Dim n As Integer = 0 : Integer.TryParse(txtSUB_Bar_Num.Text.Trim, n) : .F_Bar_Num = n
                    ' The bar diameter falls back to 10 when no item is selected or its text is
                    ' not an integer.
                    Dim fi As Integer = 10 : If Not Integer.TryParse(cboSUB_Bar_Fi.SelectedItem?.ToString(), fi) Then fi = 10
                    .G_Bar_Fi = fi
                End If
            End With
            ReList_SubPoint() : Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Updates only the position and section of the selected sub-point; its type and
        ''' reinforcement fields stay as stored.
        ''' </summary>
        Private Sub butSUB_Mod_Click(sender As Object, e As RoutedEventArgs)
            Dim idx As Integer = lstSUB.SelectedIndex
            If idx < 0 Then Return
            Dim iID As Integer = idx + 1
            Dim x As Decimal = 0 : Decimal.TryParse(txtSUB_X.Text.Trim, x)
            Dim cx As Decimal = 200 : If Not Decimal.TryParse(txtSUB_Cx.Text.Trim, cx) Then cx = 200
            Dim dx As Decimal = cx / 2 : If Not Decimal.TryParse(txtSUB_Dx.Text.Trim, dx) Then dx = cx / 2
            Dim h As Decimal = 300 : If Not Decimal.TryParse(txtSUB_H.Text.Trim, h) Then h = 300
            With molSYS_VAR.SubPoint_List(_currentSpan, iID)
                .B_X = x : .C_Section.A_B = cx : .C_Section.C_Dx = dx : .C_Section.B_H = h
            End With
            ReList_SubPoint() : lstSUB.SelectedIndex = idx
            Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Shifts later sub-points down one slot in the current span's row and lowers that span's
        ''' count. Unlike the top bars, no label is renumbered.
        ''' </summary>
        Private Sub butSUB_Del_Click(sender As Object, e As RoutedEventArgs)
            Dim idx As Integer = lstSUB.SelectedIndex
            If idx < 0 Then Return
            Dim iID As Integer = idx + 1
            Dim cntVal As Integer = molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num
            For i As Integer = iID To cntVal - 1 : molSYS_VAR.SubPoint_List(_currentSpan, i) = molSYS_VAR.SubPoint_List(_currentSpan, i + 1) : Next
            molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num = cntVal - 1 : ReList_SubPoint() : Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Resetting the count empties the current span's list; the other spans keep their
        ''' sub-points.
        ''' </summary>
        Private Sub butSUB_Clear_Click(sender As Object, e As RoutedEventArgs)
            molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num = 0 : ReList_SubPoint() : Draw_Model_Canvas()
        End Sub

#End Region

#Region "General Info"

        ''' <summary>
        ''' Copies the general info into the text boxes and the full-beam checkbox with events
        ''' suppressed, so the handlers below do not write the same values back.
        ''' </summary>
        Private Sub Return_GeneralInfo()
            _suppressEvents = True
            txtGEI_Name.Text = molSYS_VAR.General_Info.A_Label
            txtGEI_Quantity.Text = molSYS_VAR.General_Info.C_Quantity.ToString()
            txtGEI_EL.Text = molSYS_VAR.General_Info.D_EL.ToString()
            txtGEI_AxisLabel.Text = molSYS_VAR.General_Info.E_Axis_Label.A_Axis_Label
            chkFullBeam.IsChecked = molSYS_VAR.General_Info.F_Full_Beam
            _suppressEvents = False
        End Sub

        ''' <summary>
        ''' The general-info handlers check only _suppressEvents, not the file-loading status, and
        ''' store trimmed text directly.
        ''' </summary>
        Private Sub txtGEI_Name_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents Then Return
            molSYS_VAR.General_Info.A_Label = txtGEI_Name.Text.Trim()
        End Sub

        Private Sub txtGEI_Quantity_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents Then Return
            Dim q As Integer = 1
            ' A non-integer quantity is stored as 1.
            If Not Integer.TryParse(txtGEI_Quantity.Text.Trim, q) Then q = 1
            molSYS_VAR.General_Info.C_Quantity = q
        End Sub

        Private Sub txtGEI_EL_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents Then Return
            Dim el As Decimal = 0
            ' A failed parse leaves el at 0, which is then stored as the elevation.
            Decimal.TryParse(txtGEI_EL.Text.Trim, el)
            molSYS_VAR.General_Info.D_EL = el
        End Sub

        Private Sub txtGEI_AxisLabel_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents Then Return
            molSYS_VAR.General_Info.E_Axis_Label.A_Axis_Label = txtGEI_AxisLabel.Text.Trim()
        End Sub

#End Region

        ' ────────  Local node-position helpers  ────
        Private Function MX_Node(supID As Integer) As Decimal
            ' A node's position is the sum of span lengths 1 through supID, with node 0 at 0.
            ' Spans of 6000 and 4500 put node 2 at 10500.
            If supID = 0 Then Return 0
            Dim ket As Decimal = 0
            For jj As Integer = 1 To supID : ket += molSYS_VAR.Span_List(jj).A_Lenght : Next
            Return ket
        End Function

        Private Function MXR_Node(iNode As Integer) As Decimal
            ' Right face of a support: node position minus offset C_Dx plus width A_B. A 300 wide
            ' support with Dx 150 at node 6000 has its right face at 6150.
            Return MX_Node(iNode) - molSYS_VAR.Support_List(iNode).B_Section.C_Dx + molSYS_VAR.Support_List(iNode).B_Section.A_B
        End Function

        Private Function MXL_Node(iNode As Integer) As Decimal
            ' Left face of a support: node position minus C_Dx. The same support as above has its
            ' left face at 5850.
            Return MX_Node(iNode) - molSYS_VAR.Support_List(iNode).B_Section.C_Dx
        End Function

        ' Clear span length between the faces of supports s-1 and s:
        '   Lo = MXL_Node(s) − MXR_Node(s-1)
        Private Function MX_ClearSpan(sID As Integer) As Decimal
            ' Span 0 or below has no supports on both sides, so it returns 0. Supports at 0 and
            ' 6000, each 300 wide with Dx 150, give 5850 − 150 = 5700.
            If sID <= 0 Then Return 0
            Return MXL_Node(sID) - MXR_Node(sID - 1)
        End Function

        ' Section height for a given span, clamped to 1..Span_Num.
        Private Function SpanH(spanIdx As Integer) As Decimal
            ' In range, the span's own section height is returned. Out of range, the index is
            ' clamped, so 0 reads span 1 and Span_Num + 1 reads the last span. With no spans, 400
            ' is returned.
            If spanIdx >= 1 AndAlso spanIdx <= molSYS_VAR.Span_Num Then
                Return molSYS_VAR.Span_List(spanIdx).B_Section.B_H
            End If
            Return If(molSYS_VAR.Span_Num > 0,
                      molSYS_VAR.Span_List(Math.Max(1, Math.Min(molSYS_VAR.Span_Num, spanIdx))).B_Section.B_H,
                      400D)
        End Function

    End Class

End Namespace
