' Provides the code-behind for a beam reinforcement editing window whose handlers read and write
' span, support, stirrup, sub-point and general data held in the shared molSYS_VAR store and
' redraw an elevation of the beam on the picModel canvas. Each editing handler returns early while
' _suppressEvents is set, so the loader routines can fill controls without writing the values
' straight back into the store. Most handlers also skip while a file is loading. Sub-point edits
' rebuild the list box and call Draw_Model_Canvas. That method derives a fresh scale and origin
' from the span and support geometry before any shape is drawn.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits Window

    Friend WithEvents picModel As Canvas
    Friend WithEvents tabMain As TabControl
    Friend WithEvents cboSTI_Fi As ComboBox
    Friend WithEvents cboSTI_Distr_Type As ComboBox
    Friend WithEvents txtSTI_A1 As TextBox
    Friend WithEvents lblSTI_A2 As TextBlock
    Friend WithEvents txtSTI_A2 As TextBox
    Friend WithEvents cboSTI_Type As ComboBox
    Friend WithEvents txtSTI_DistrTypeInfo As TextBlock
    Friend WithEvents txtSTI_TypeInfo As TextBlock
    Friend WithEvents chkSUB_Type_Beam As CheckBox
    Friend WithEvents chkSUB_Type_Pilar As CheckBox
    Friend WithEvents txtSUB_X As TextBox
    Friend WithEvents txtSUB_Cx As TextBox
    Friend WithEvents txtSUB_Dx As TextBox
    Friend WithEvents txtSUB_H As TextBox
    Friend WithEvents chkSUB_HasTypical As CheckBox
    Friend WithEvents grpSUB_Gia_cuong As StackPanel
    Friend WithEvents chkSUB_Type_Stirrup As CheckBox
    Friend WithEvents chkSUB_Type_Hungbar As CheckBox
    Friend WithEvents lblSUB_BarNum As TextBlock
    Friend WithEvents txtSUB_Bar_Num As TextBox
    Friend WithEvents lblSUB_BarFi As TextBlock
    Friend WithEvents cboSUB_Bar_Fi As ComboBox
    Friend WithEvents lblSUB_CurrentSpan As TextBlock
    Friend WithEvents lstSUB As ListBox
    Friend WithEvents txtGEI_Name As TextBox
    Friend WithEvents txtGEI_Quantity As TextBox
    Friend WithEvents txtGEI_EL As TextBox
    Friend WithEvents txtGEI_AxisLabel As TextBox
    Friend WithEvents chkFullBeam As CheckBox

#Region "Phần chung"

    ' ---- Trạng thái ----

    ' ---- Tham số vẽ ----

    ' =========================================================
    ' CẬP NHẬT GIAO DIỆN CỐT THÉP ĐẠI (STI)
    ' =========================================================
    Private Sub Update_STI_Display()
        ' --- Mô tả kiểu phân bố ---
        Dim iDistrType As Integer = cboSTI_Distr_Type.SelectedIndex ' 0-basis
        ' The combo index is 0-based: index 0 means uniform spacing and hides the second spacing
        ' input, while every other index is shown as the quarter-span layout with A2 visible.
        Select Case iDistrType
            Case 0 ' Đều
                txtSTI_DistrTypeInfo.Text = "Đều"
                lblSTI_A2.Visibility = Visibility.Collapsed
                txtSTI_A2.Visibility = Visibility.Collapsed
            Case Else ' 1/4 L
                txtSTI_DistrTypeInfo.Text = "1/4 L"
                lblSTI_A2.Visibility = Visibility.Visible
                txtSTI_A2.Visibility = Visibility.Visible
        End Select
        ' --- Mô tả kiểu đai ---
        Dim arType() As String = {"Đai Kép", "Đơn+Kép", "Kép+Đơn", "Đơn+Kép+Đơn", "Đai Đơn"}
        Dim iType As Integer = cboSTI_Type.SelectedIndex
        ' An index outside the five labels, including -1 when nothing is selected, clears the
        ' description instead of throwing.
        If iType >= 0 AndAlso iType < arType.Length Then
            txtSTI_TypeInfo.Text = arType(iType)
        Else
            txtSTI_TypeInfo.Text = ""
        End If
    End Sub

    Private Sub cboSTI_Fi_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Every stirrup handler writes to the entry of _currentSpan, so that field must already
        ' index a valid span before the user can change these controls.
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If cboSTI_Fi.SelectedIndex < 0 Then Exit Sub
        ' The selected item is converted with CInt, so the combo is expected to hold numeric
        ' diameters.
        molSYS_VAR.Stirrup_List(_currentSpan).B_Fi = CInt(cboSTI_Fi.SelectedItem)
    End Sub

    Private Sub cboSTI_Distr_Type_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If cboSTI_Distr_Type.SelectedIndex < 0 Then Exit Sub
        ' The stored value is shifted by one so that 0 stays free for the null case; for example,
        ' combo index 1 is stored as 2.
        molSYS_VAR.Stirrup_List(_currentSpan).C_Distr_Type = cboSTI_Distr_Type.SelectedIndex + 1 ' Enum: 0-Null,1=Đều,2=1/4L
        Update_STI_Display()
    End Sub

    Private Sub txtSTI_A1_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim dVal As Decimal
        ' Text that does not parse, such as an empty box while typing, leaves the stored A1
        ' unchanged rather than resetting it.
        If Decimal.TryParse(txtSTI_A1.Text.Trim, dVal) Then
            molSYS_VAR.Stirrup_List(_currentSpan).D_A1 = dVal
        End If
    End Sub

    Private Sub txtSTI_A2_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim dVal As Decimal
        If Decimal.TryParse(txtSTI_A2.Text.Trim, dVal) Then
            molSYS_VAR.Stirrup_List(_currentSpan).E_A2 = dVal
        End If
    End Sub

    Private Sub cboSTI_Type_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If cboSTI_Type.SelectedIndex < 0 Then Exit Sub
        ' As with the distribution type, the stored ID is the combo index plus one; for example,
        ' index 4 is stored as 5.
        molSYS_VAR.Stirrup_List(_currentSpan).F_Type_ID = cboSTI_Type.SelectedIndex + 1 ' Enum: 0=Null,1=Đai Kép,...,5=Đai Đơn
        Update_STI_Display()
    End Sub

    ' ---- Đồng bộ sang các nhịp sau ----
    Private Sub butSTI_ApplyToAfter_Click(sender As Object, e As RoutedEventArgs)
        ' The loop starts at the source span itself, so the first pass copies the entry onto
        ' itself, and then the five stirrup fields are copied to every later span up to Span_Num.
        ' No redraw or control refresh follows the copy.
        Dim iSource As Integer = _currentSpan
        For i As Integer = iSource To molSYS_VAR.Span_Num
            molSYS_VAR.Stirrup_List(i).B_Fi = molSYS_VAR.Stirrup_List(iSource).B_Fi
            molSYS_VAR.Stirrup_List(i).C_Distr_Type = molSYS_VAR.Stirrup_List(iSource).C_Distr_Type
            molSYS_VAR.Stirrup_List(i).D_A1 = molSYS_VAR.Stirrup_List(iSource).D_A1
            molSYS_VAR.Stirrup_List(i).E_A2 = molSYS_VAR.Stirrup_List(iSource).E_A2
            molSYS_VAR.Stirrup_List(i).F_Type_ID = molSYS_VAR.Stirrup_List(iSource).F_Type_ID
        Next
    End Sub

    Private Sub butSTI_ApplyToAll_Click(sender As Object, e As RoutedEventArgs)
        Dim iSource As Integer = _currentSpan
        ' Spans are numbered from 1 here, so any entry at index 0 of Stirrup_List is not touched.
        For i As Integer = 1 To molSYS_VAR.Span_Num
            molSYS_VAR.Stirrup_List(i).B_Fi = molSYS_VAR.Stirrup_List(iSource).B_Fi
            molSYS_VAR.Stirrup_List(i).C_Distr_Type = molSYS_VAR.Stirrup_List(iSource).C_Distr_Type
            molSYS_VAR.Stirrup_List(i).D_A1 = molSYS_VAR.Stirrup_List(iSource).D_A1
            molSYS_VAR.Stirrup_List(i).E_A2 = molSYS_VAR.Stirrup_List(iSource).E_A2
            molSYS_VAR.Stirrup_List(i).F_Type_ID = molSYS_VAR.Stirrup_List(iSource).F_Type_ID
        Next
    End Sub

#End Region

#Region "Tab điểm đầu dầm phụ/cột [SUB]"

    ' =========================================================
    '  TAB 2: ĐIỂM ĐẦU DẦM PHỤ / CỘT (SUB)
    ' =========================================================

    Private Sub Return_SubPoint_Info()
        ' Hiển thị thông tin điểm / cột đầu tiên của nhịp hiện tại
        _suppressEvents = True

        ' Resets the input controls to defaults (sub-beam type, no reinforcement group) inside the
        ' suppression block, so none of the TextChanged or Checked handlers store these defaults.
        lblSUB_CurrentSpan.Text = "Nhịp " & _currentSpan.ToString

        chkSUB_Type_Beam.IsChecked = True
        chkSUB_Type_Pilar.IsChecked = False

        chkSUB_HasTypical.IsChecked = False
        grpSUB_Gia_cuong.Visibility = Visibility.Collapsed

        _suppressEvents = False
    End Sub


    Private Sub ReList_SubPoint()
        ' Hiển thị danh sách điểm / cột hiện tại của nhịp _currentSpan
        lstSUB.ItemsSource = Nothing
        ' Only the first D_SubPoint_Num entries of the span are listed, so entries beyond the
        ' count are ignored. A count of 0 gives an empty list.
        Dim iCount As Integer = molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num
        ' List positions are 0-based but the labels and SubPoint_List are 1-based. A_Type 1 is
        ' shown as a sub-beam and any other value as a column.
        lstSUB.ItemsSource = (From j As Integer In Enumerable.Range(1, iCount)
                              Select String.Format("{0}. {1} X={2}",
                                j,
                                If(molSYS_VAR.SubPoint_List(_currentSpan, j).A_Type = 1, "Dầm phụ", "Cột"),
                                molSYS_VAR.SubPoint_List(_currentSpan, j).B_X)).ToList
    End Sub

    Private Sub chkSUB_Type_Beam_Click(sender As Object, e As RoutedEventArgs)
        ' Keeps the beam and column boxes acting as a mutually exclusive pair by always setting
        ' the other box to the opposite state.
        chkSUB_Type_Pilar.IsChecked = Not chkSUB_Type_Beam.IsChecked
    End Sub

    Private Sub chkSUB_Type_Pilar_Click(sender As Object, e As RoutedEventArgs)
        chkSUB_Type_Beam.IsChecked = Not chkSUB_Type_Pilar.IsChecked
    End Sub

    Private Sub chkSUB_HasTypical_CheckedChanged(sender As Object, e As RoutedEventArgs)
        ' Returns when the panel field is not yet assigned, which can happen if this event fires
        ' while the window is still being built.
        If grpSUB_Gia_cuong Is Nothing Then Exit Sub
        ' VB's If treats a Nothing (indeterminate) check state as false, so the group is hidden in
        ' that case.
        grpSUB_Gia_cuong.Visibility = If(chkSUB_HasTypical.IsChecked, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub chkSUB_Type_Stirrup_Click(sender As Object, e As RoutedEventArgs)
        ' Stirrups need only a count, so the diameter inputs are hidden. The hanging-bar handler
        ' below shows them again.
        lblSUB_BarNum.Text = "Số lượng đai:"
        lblSUB_BarFi.Visibility = Visibility.Collapsed
        cboSUB_Bar_Fi.Visibility = Visibility.Collapsed
    End Sub

    Private Sub chkSUB_Type_Hungbar_Click(sender As Object, e As RoutedEventArgs)
        lblSUB_BarNum.Text = "Số lượng cốt treo:"
        lblSUB_BarFi.Visibility = Visibility.Visible
        cboSUB_Bar_Fi.Visibility = Visibility.Visible
    End Sub

    Private Sub txtSUB_X_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If molSYS_VAR.Span_List Is Nothing Then Exit Sub
        ' The method only validates the value and does not store it. The value is stored later by
        ' the Add or Modify buttons.
        If _currentSpan < 0 OrElse _currentSpan >= molSYS_VAR.Span_List.Count Then Exit Sub

        Dim dVal As Decimal
        If Not Decimal.TryParse(txtSUB_X.Text.Trim, dVal) Then Exit Sub

        Dim dSpanL As Decimal = molSYS_VAR.Span_List(_currentSpan).A_Lenght
        If dSpanL <= 0 Then Exit Sub   ' Chưa nhập chiều dài nhịp, bỏ qua kiểm tra

        ' The point must lie strictly inside the span. With a span length of 6000, the values 0
        ' and 6000 both raise the warning, and 5999 does not.
        If dVal <= 0 OrElse dVal >= dSpanL Then
            MessageBox.Show("X phải trong khoảng 0 < X < " & dSpanL.ToString & " (chiều dài nhịp).",
                            "Giá trị không hợp lệ", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If

    End Sub

    Private Sub txtSUB_Cx_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If txtSUB_Dx Is Nothing Then Exit Sub
        Dim dVal As Decimal
        ' A non-positive width gets a warning and leaves Dx untouched.
        If Not Decimal.TryParse(txtSUB_Cx.Text.Trim, dVal) Then Exit Sub
        If dVal <= 0 Then
            MessageBox.Show("Cx phải lớn hơn 0.", "Giá trị không hợp lệ", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        ' Suppression wraps the write to Dx so that setting its text does not set off handlers for
        ' the new value. For example, Cx = 300 fills Dx with 150.
        _suppressEvents = True
        txtSUB_Dx.Text = (dVal / 2D).ToString
        _suppressEvents = False
    End Sub

    Private Sub txtSUB_H_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        ' txtSUB_H: chiều cao vế cột (kép) - chỉ kiểm tra đơn giản
        Dim dVal As Decimal
        ' Like the X check, this only warns and does not store the value.
        If Not Decimal.TryParse(txtSUB_H.Text.Trim, dVal) Then Exit Sub
        If dVal <= 0 Then
            MessageBox.Show("H phải lớn hơn 0.", "Giá trị không hợp lệ", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    Private Sub lstSUB_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim iIdx As Integer = lstSUB.SelectedIndex
        If iIdx < 0 Then Exit Sub
        ' Converts the 0-based list position to the 1-based slot used by SubPoint_List.
        Dim iSub As Integer = iIdx + 1 ' 1-based

        Dim info As molSYS_TYPE.SubPoint_Info = molSYS_VAR.SubPoint_List(_currentSpan, iSub)

        ' All fields are loaded under suppression so that filling txtSUB_X, txtSUB_Cx and the
        ' others does not start validation pop-ups or the automatic Dx = Cx/2 rewrite.
        _suppressEvents = True
        ' Type codes are 1 for a sub-beam and 2 for a column, and the reinforcement type codes are
        ' 1 for stirrups and 2 for hanging bars.
        chkSUB_Type_Beam.IsChecked = (info.A_Type = 1)
        chkSUB_Type_Pilar.IsChecked = (info.A_Type = 2)

        txtSUB_X.Text = info.B_X.ToString
        txtSUB_Cx.Text = info.C_Section.A_B.ToString
        txtSUB_Dx.Text = info.C_Section.C_Dx.ToString
        txtSUB_H.Text = info.C_Section.B_H.ToString

        chkSUB_HasTypical.IsChecked = info.D_Has_Typical
        grpSUB_Gia_cuong.Visibility = If(info.D_Has_Typical, Visibility.Visible, Visibility.Collapsed)
        chkSUB_Type_Stirrup.IsChecked = (info.E_Typical_Type = 1)
        chkSUB_Type_Hungbar.IsChecked = (info.E_Typical_Type = 2)

        txtSUB_Bar_Num.Text = info.F_Bar_Num.ToString
        ' The diameter is matched against the combo by its string form.
        SelectComboByValue(cboSUB_Bar_Fi, info.G_Bar_Fi.ToString)

        _suppressEvents = False
    End Sub

    Private Sub butSUB_Add_Click(sender As Object, e As RoutedEventArgs)
        Dim iCount As Integer = molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num
        ' A span holds at most 9 sub-points. Further clicks do nothing.
        If iCount >= 9 Then Exit Sub
        ' Fallbacks for unparsable input are X = 0, width 200, Dx equal to half the width and
        ' height 300. For example, if only Cx = 250 parses, the point is stored with Dx = 125 and
        ' H = 300.
        Dim dX As Decimal = 0D : Decimal.TryParse(txtSUB_X.Text.Trim, dX)
        Dim dCx As Decimal : If Not Decimal.TryParse(txtSUB_Cx.Text.Trim, dCx) Then dCx = 200D
        Dim dDx As Decimal : If Not Decimal.TryParse(txtSUB_Dx.Text.Trim, dDx) Then dDx = dCx / 2D
        Dim dH As Decimal : If Not Decimal.TryParse(txtSUB_H.Text.Trim, dH) Then dH = 300D

        ' The count is raised before the slot is filled, so the new point goes into the 1-based
        ' slot equal to the new count.
        iCount += 1
        molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num = iCount
        With molSYS_VAR.SubPoint_List(_currentSpan, iCount)
            .A_Type = If(chkSUB_Type_Beam.IsChecked, 1, 2)
            .B_X = dX
            .C_Section.A_B = dCx
            .C_Section.C_Dx = dDx
            .C_Section.B_H = dH
            .D_Has_Typical = chkSUB_HasTypical.IsChecked
            ' The reinforcement type, count and diameter are written only when the box is checked.
            ' Otherwise those fields of the slot keep whatever values they already held.
            If .D_Has_Typical Then
                .E_Typical_Type = If(chkSUB_Type_Stirrup.IsChecked, 1, 2)
                Dim iNum As Integer = 0 : Integer.TryParse(txtSUB_Bar_Num.Text.Trim, iNum) : .F_Bar_Num = iNum
                ' The diameter defaults to 10 when nothing is selected or the selected item is not
                ' an integer.
                Dim iFi As Integer : If Not Integer.TryParse(cboSUB_Bar_Fi.SelectedItem?.ToString(), iFi) Then iFi = 10
                .G_Bar_Fi = iFi
            End If
        End With

        ReList_SubPoint()
        Draw_Model_Canvas()
    End Sub

    Private Sub butSUB_Mod_Click(sender As Object, e As RoutedEventArgs)
        Dim iIdx As Integer = lstSUB.SelectedIndex
        If iIdx < 0 Then Exit Sub
        Dim iSub As Integer = iIdx + 1

        Dim dX As Decimal = 0D : Decimal.TryParse(txtSUB_X.Text.Trim, dX)
        Dim dCx As Decimal : If Not Decimal.TryParse(txtSUB_Cx.Text.Trim, dCx) Then dCx = 200D
        Dim dDx As Decimal : If Not Decimal.TryParse(txtSUB_Dx.Text.Trim, dDx) Then dDx = dCx / 2D
        Dim dH As Decimal : If Not Decimal.TryParse(txtSUB_H.Text.Trim, dH) Then dH = 300D

        ' Modify rewrites only the position and section. The type and the reinforcement fields of
        ' the point stay as they were.
        With molSYS_VAR.SubPoint_List(_currentSpan, iSub)
            .B_X = dX
            .C_Section.A_B = dCx
            .C_Section.C_Dx = dDx
            .C_Section.B_H = dH
        End With

        ReList_SubPoint()
        ' Rebuilding the list clears its selection, so the previous index is restored. Doing this
        ' also runs the selection handler, which reloads the controls from the stored point.
        lstSUB.SelectedIndex = iIdx
        Draw_Model_Canvas()
    End Sub

    Private Sub butSUB_Del_Click(sender As Object, e As RoutedEventArgs)
        Dim iIdx As Integer = lstSUB.SelectedIndex
        If iIdx < 0 Then Exit Sub
        Dim iSub As Integer = iIdx + 1
        Dim iCount As Integer = molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num
        ' Closes the gap by shifting each later entry down one slot. For example, with 4 points,
        ' deleting point 2 copies slot 3 into slot 2 and slot 4 into slot 3, and the count becomes
        ' 3. Slot 4 keeps stale data beyond the count.
        For j As Integer = iSub To iCount - 1
            molSYS_VAR.SubPoint_List(_currentSpan, j) = molSYS_VAR.SubPoint_List(_currentSpan, j + 1)
        Next
        molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num = iCount - 1
        ReList_SubPoint()
        Draw_Model_Canvas()
    End Sub

    Private Sub butSUB_Clear_Click(sender As Object, e As RoutedEventArgs)
        ' Only the count is reset. The stored entries remain but are ignored, because every reader
        ' stops at D_SubPoint_Num.
        molSYS_VAR.Span_List(_currentSpan).D_SubPoint_Num = 0
        ReList_SubPoint()
        Draw_Model_Canvas()
    End Sub


#End Region

#Region "Dữ liệu [GEI]"
    ' =========================================================
    '  TAB 8: DỮ LIỆU CHUNG (GEI)
    ' =========================================================

    Private Sub Return_GeneralInfo()
        ' Loads the general data under suppression so the GEI TextChanged handlers do not write it
        ' back. Those handlers check only _suppressEvents and not the file-load flag.
        _suppressEvents = True
        txtGEI_Name.Text = molSYS_VAR.General_Info.A_Label
        txtGEI_Quantity.Text = molSYS_VAR.General_Info.C_Quantity.ToString
        txtGEI_EL.Text = molSYS_VAR.General_Info.D_EL.ToString
        txtGEI_AxisLabel.Text = molSYS_VAR.General_Info.E_Axis_Label.A_Axis_Label
        chkFullBeam.IsChecked = molSYS_VAR.General_Info.F_Full_Beam
        _suppressEvents = False
    End Sub

    Private Sub txtGEI_Name_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents Then Exit Sub
        molSYS_VAR.General_Info.A_Label = txtGEI_Name.Text.Trim
    End Sub

    Private Sub txtGEI_Quantity_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents Then Exit Sub
        ' A quantity that does not parse is stored as 1, so clearing the box writes 1 to the
        ' store.
        Dim iQty As Integer : If Not Integer.TryParse(txtGEI_Quantity.Text.Trim, iQty) Then iQty = 1
        molSYS_VAR.General_Info.C_Quantity = iQty
    End Sub

    Private Sub txtGEI_EL_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents Then Exit Sub
        ' An elevation that does not parse is stored as 0.
        Dim dEL As Decimal = 0D : Decimal.TryParse(txtGEI_EL.Text.Trim, dEL)
        molSYS_VAR.General_Info.D_EL = dEL
    End Sub

    Private Sub txtGEI_AxisLabel_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _suppressEvents Then Exit Sub
        molSYS_VAR.General_Info.E_Axis_Label.A_Axis_Label = txtGEI_AxisLabel.Text.Trim
    End Sub


#End Region

#Region "Tab vẽ nhịp [DRA]"

    ' =========================================================
    '  CÔNG CỤ VẼ CANVAS
    ' =========================================================

    ' Tọa độ X theo thực tế từ tim gối supID
    Private Function MX_Node(ByVal supID As Integer) As Decimal
        ' A support's axis position is the running sum of the lengths of spans 1 to supID, so
        ' support 0 sits at 0. For example, spans of 6000 and 4500 put support 2 at 10500.
        If supID = 0 Then
            MX_Node = 0
        Else
            Dim xN As Decimal = 0
            For i As Integer = 1 To supID
                xN += molSYS_VAR.Span_List(i).A_Lenght
            Next
            MX_Node = xN
        End If
    End Function

    ' Tọa độ X theo thực tế của mép phải gối
    Private Function MXR_Node(ByVal iNode As Integer) As Decimal
        ' The right face is the left face (axis minus C_Dx) plus the section width A_B. For
        ' example, with the axis at 6000, A_B = 300 and C_Dx = 150, the faces are at 5850 and
        ' 6150.
        MXR_Node = MX_Node(iNode) - molSYS_VAR.Support_List(iNode).B_Section.C_Dx + molSYS_VAR.Support_List(iNode).B_Section.A_B
    End Function

    ' Tọa độ X theo thực tế của mép trái gối
    Private Function MXL_Node(ByVal iNode As Integer) As Decimal
        MXL_Node = MX_Node(iNode) - molSYS_VAR.Support_List(iNode).B_Section.C_Dx
    End Function

    ' Chiều dài thông thủy của nhịp sID
    Private Function MX_ClearSpan(ByVal sID As Integer) As Decimal
        If sID <= 0 Then
            MX_ClearSpan = 0
        Else
            ' The clear span runs from the right face of the previous support to the left face of
            ' this one. For example, a right face at 150 and a left face at 5850 give 5700.
            MX_ClearSpan = MXL_Node(sID) - MXR_Node(sID - 1)
        End If
    End Function

    ' Lấy chiều cao nhịp
    Private Function SpanH(ByVal spanIdx As Integer) As Decimal
        If spanIdx >= 1 AndAlso spanIdx <= molSYS_VAR.Span_Num Then
            Return molSYS_VAR.Span_List(spanIdx).B_Section.B_H
        End If
        If molSYS_VAR.Span_Num > 0 Then
            ' An index outside 1 to Span_Num is clamped to the nearest span. For example, index 0
            ' with 3 spans uses span 1. With no spans, the fallback height is 400.
            Return molSYS_VAR.Span_List(Math.Max(1, Math.Min(molSYS_VAR.Span_Num, spanIdx))).B_Section.B_H
        End If
        Return 400D
    End Function

    ' Tính toán hệ tọa độ vẽ
    Private Sub CalcDrawTransform(ByVal canvasW As Double, ByVal canvasH As Double)
        Dim dPadLeft As Decimal = 50
        Dim dPadRight As Decimal = 20
        ' The drawable length runs from the left face of the first support to the right face of
        ' the last one. When it is not positive, the previous scale and origin are kept.
        Dim dUsefulW As Decimal = MXR_Node(molSYS_VAR.Span_Num) - MXL_Node(0)
        If dUsefulW <= 0 Then Exit Sub

        Dim dBeamHMax As Decimal = 0
        For j As Integer = 1 To molSYS_VAR.Span_Num
            If molSYS_VAR.Span_List(j).B_Section.B_H > dBeamHMax Then dBeamHMax = molSYS_VAR.Span_List(j).B_Section.B_H
        Next
        Dim dBeamY0 As Decimal = 0D
        Dim dBeamY1 As Decimal = -dBeamHMax
        ' A near-zero beam height is replaced by 400, so the vertical fit below never divides by
        ' zero.
        If Math.Abs(dBeamY0 - dBeamY1) < 1 Then dBeamY1 = -400D

        ' The scale is the tighter of the horizontal fit (canvas width minus 100 px over the beam
        ' length) and the vertical fit (canvas height minus 80 px over the beam height). For
        ' example, an 800 x 400 canvas with a 12300 length and a 600 height gives min(700/12300,
        ' 320/600), which is about 0.0569.
        _drScale = Math.Min((CDec(canvasW) - 2D * dPadLeft) / dUsefulW,
               (CDec(canvasH) - 4D * dPadRight) / Math.Abs(dBeamY0 - dBeamY1))
        If _drScale <= 0 Then _drScale = 1D

        ' The origin is offset by C_Dx of support 0, so that the left face of support 0, at model
        ' X = -C_Dx, lands exactly 50 px from the canvas edge.
        _drXo = dPadLeft + molSYS_VAR.Support_List(0).B_Section.C_Dx * _drScale
        ' The origin is centred vertically on the beam band. The top (Y = 0) maps to canvasH/2 -
        ' H*scale/2 and the bottom (Y = -H) maps to canvasH/2 + H*scale/2.
        _drYo = CDec(canvasH) / 2D + (dBeamY0 + dBeamY1) * _drScale / 2D
        ' _drYmax is the smaller screen value, 20 px above the beam top, and _drYmin is 20 px
        ' below its bottom. Together they bound the vertical marker lines.
        _drYmax = _drYo - dBeamY0 * _drScale - dPadRight
        _drYmin = _drYo - dBeamY1 * _drScale + dPadRight
    End Sub

    Private Function ToSX(ByVal X As Decimal) As Double
        Return CDbl(_drXo + X * _drScale)
    End Function

    Private Function ToSY(ByVal Y As Decimal) As Double
        ' Screen Y grows downward, so the model Y is subtracted from the origin.
        Return CDbl(_drYo - Y * _drScale)
    End Function

    Private Sub PicLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal color As Brush, ByVal thick As Double)
        Dim ln As New Line With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .Stroke = color, .StrokeThickness = thick}
        picModel.Children.Add(ln)
    End Sub

    Private Sub PicRect(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal color As Brush, ByVal thick As Double)
        ' The two corners may come in any order. The rectangle is positioned from their minimum
        ' and sized from their absolute differences.
        Dim sx0 As Double = Math.Min(x1, x2)
        Dim sy0 As Double = Math.Min(y1, y2)
        Dim w As Double = Math.Abs(x1 - x2)
        Dim h As Double = Math.Abs(y1 - y2)
        Dim rect = New System.Windows.Shapes.Rectangle With {
                .Width = w,
                .Height = h,
                .Stroke = color,
                .StrokeThickness = thick,
                .Fill = Brushes.Transparent
            }
        Canvas.SetLeft(rect, sx0)
        Canvas.SetTop(rect, sy0)
        picModel.Children.Add(rect)
    End Sub

    Private Sub PicText(ByVal text As String, ByVal x As Double, ByVal y As Double, ByVal color As Brush)
        Dim tb As New TextBlock With {.Text = text, .Foreground = color, .FontSize = 11}
        Canvas.SetLeft(tb, x)
        Canvas.SetTop(tb, y)
        picModel.Children.Add(tb)
    End Sub

    Private Sub PicAxisLabel(ByVal x As Double, ByVal y As Double, ByVal label As String)
        ' The marker is a 20 px circle centred on (x, y). The label is offset by 5 and 7 px so
        ' that short text sits roughly inside it.
        Dim mark = New Shapes.Ellipse With {
                .Width = 20.0,
                .Height = 20.0,
                .Fill = Brushes.Black,
                .Stroke = Brushes.Blue,
                .StrokeThickness = 1.0
            }

        Canvas.SetLeft(mark, x - 10.0)
        Canvas.SetTop(mark, y - 10.0)
        picModel.Children.Add(mark)

        ' ── Text ──
        Dim txt = New TextBlock With {
                .Text = label,
                .Foreground = Brushes.White,
                .FontSize = 9.0
            }

        Canvas.SetLeft(txt, x - 5.0)
        Canvas.SetTop(txt, y - 7.0)
        picModel.Children.Add(txt)
    End Sub

    Private Sub picModel_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        Draw_Model_Canvas()
    End Sub

    Private Sub Draw_Model_Canvas()
        ' Clearing comes first, so the canvas is emptied even when there are no spans or it is too
        ' small to draw.
        picModel.Children.Clear()
        If molSYS_VAR.Span_Num = 0 Then Exit Sub
        Dim dCanvasW As Double = picModel.ActualWidth
        Dim dCanvasH As Double = picModel.ActualHeight
        ' This skips drawing before layout, when ActualWidth and ActualHeight are still 0 or tiny.
        If dCanvasW < 20 OrElse dCanvasH < 20 Then Exit Sub

        ' The transform must be computed before any shape is placed, because ToSX and ToSY read
        ' the scale and origin fields that it sets.
        CalcDrawTransform(dCanvasW, dCanvasH)

        Draw_Span_Canvas()
        Draw_Support_Canvas()
        Draw_Select_Canvas()

        ' Vẽ cốt thép theo Tab cấu hình tham số cốt thép
        Dim cTabIdx As Integer = tabMain.SelectedIndex
        ' Only the tabs at indexes 2 to 5 add a reinforcement layer on top of the base drawing.
        ' Other tabs show spans, supports and the selection only.
        If cTabIdx = 2 Then Draw_Bar_MBB_Canvas()
        If cTabIdx = 3 Then Draw_Bar_ABB_Canvas()
        If cTabIdx = 4 Then Draw_Bar_MTB_Canvas()
        If cTabIdx = 5 Then Draw_Bar_ATB_Canvas()

    End Sub

#End Region

#Region "Draw-Span"
    ' =========================================================
    '  VẼ NHỊP VÀ GỐI
    ' =========================================================

    ' Vẽ dầm với đường nét của dầm là đường liền, màu xanh chanh, độ dày 1.
    Private Sub Draw_Span_Canvas()
        Dim iSPAN_Num = molSYS_VAR.Span_Num
        For iSpan As Integer = 1 To iSPAN_Num
            ' Trục trái, phải của nhịp
            Dim sx0 As Double = ToSX(MXR_Node(iSpan - 1))
            Dim sx1 As Double = ToSX(MXL_Node(iSpan))
            ' Trục trên, dưới của nhịp
            Dim sy0 As Double = Me.ToSY(0D)
            ' The beam top lies at Y = 0 and its soffit lies at minus the span height, matching
            ' the band that CalcDrawTransform fits to the canvas.
            Dim sy1 As Double = Me.ToSY(-molSYS_VAR.Span_List(iSpan).B_Section.B_H)
            ' Gọi thủ tục vẽ Line
            PicLine(sx0, sy0, sx1, sy0, Brushes.Lime, 1.0)
            PicLine(sx0, sy1, sx1, sy1, Brushes.Lime, 1.0)
            ' Vẽ các đường thẳng vị trí đầu dầm phụ hoặc đầu cột
            Dim iSubPointNum = molSYS_VAR.Span_List(iSpan).D_SubPoint_Num
            For iSubPoint As Integer = 1 To iSubPointNum
                ' A sub-point's X is measured from the axis of the span's left support, not from
                ' its face. Its vertical line runs 20 px beyond the beam band on both sides.
                Dim sx As Double = ToSX(MX_Node(iSpan - 1) + molSYS_VAR.SubPoint_List(iSpan, iSubPoint).B_X)
                Me.PicLine(sx, CDbl(_drYmin), sx, CDbl(_drYmax), Brushes.DodgerBlue, 1)
            Next
        Next
    End Sub

#End Region

End Class
End Namespace
