' Handles the save and cancel buttons of the beam steel design window, plus a helper that selects
' a combo box item by its text. Save first checks that every span has bottom and top main bars,
' stopping at the first gap. It then copies the current span's stirrup settings and span 1's slab
' settings onto every span in the shared molSYS_VAR state. After that, CollectFromGlobals pulls
' that state into _data, which becomes ResultData before the window closes with a true result.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports sxCAD_NET10.CutSteel
Imports sxcad.modDatTruc
Imports sxCAD_NET10.KHUNG_BTCT_3D
Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits System.Windows.Window

#If False Then ' fields the XAML generates (the build takes those)
    Friend WithEvents lblBeamKey As System.Windows.Controls.TextBlock

    Friend WithEvents lblStory As System.Windows.Controls.TextBlock

    Friend WithEvents lblCurrentSpan As System.Windows.Controls.TextBlock

    Friend WithEvents txtSPAN_Quantity As System.Windows.Controls.TextBox

    Friend WithEvents txtSPAN_L As System.Windows.Controls.TextBox

    Friend WithEvents txtSPAN_B As System.Windows.Controls.TextBox

    Friend WithEvents txtSPAN_H As System.Windows.Controls.TextBox

    Friend WithEvents txtSPAN_Dx As System.Windows.Controls.TextBox

    Friend WithEvents cboSPAN_BarCapacity As System.Windows.Controls.ComboBox

    Friend WithEvents butSPAN_ApplyToAfter As System.Windows.Controls.Button

    Friend WithEvents butSPAN_ApplyToAll As System.Windows.Controls.Button

    Friend WithEvents cboSLAB_Type As System.Windows.Controls.ComboBox

    Friend WithEvents lblSLAB_Hf1 As System.Windows.Controls.TextBlock

    Friend WithEvents txtSLAB_Hf1 As System.Windows.Controls.TextBox

    Friend WithEvents lblSLAB_Cf1 As System.Windows.Controls.TextBlock

    Friend WithEvents txtSLAB_Cf1 As System.Windows.Controls.TextBox

    Friend WithEvents lblSLAB_Hf2 As System.Windows.Controls.TextBlock

    Friend WithEvents txtSLAB_Hf2 As System.Windows.Controls.TextBox

    Friend WithEvents lblSLAB_Cf2 As System.Windows.Controls.TextBlock

    Friend WithEvents txtSLAB_Cf2 As System.Windows.Controls.TextBox

    Friend WithEvents butSLB_ApplyToAfter As System.Windows.Controls.Button

    Friend WithEvents butSLB_ApplyToAll As System.Windows.Controls.Button

    Friend WithEvents lblSUP_H As System.Windows.Controls.TextBlock

    Friend WithEvents lblSUP_StirrupNum As System.Windows.Controls.TextBlock

    Friend WithEvents butSUP_ApplyToAfter As System.Windows.Controls.Button

    Friend WithEvents butSUP_AutoLabel As System.Windows.Controls.Button

    Friend WithEvents butMBB_Add As System.Windows.Controls.Button

    Friend WithEvents butMBB_AddReActive As System.Windows.Controls.Button

    Friend WithEvents butMBB_Mod As System.Windows.Controls.Button

    Friend WithEvents butMBB_Del As System.Windows.Controls.Button

    Friend WithEvents butMBB_Clear As System.Windows.Controls.Button

    Friend WithEvents cboABB_Fi As System.Windows.Controls.ComboBox

    Friend WithEvents butABB_Add As System.Windows.Controls.Button

    Friend WithEvents butABB_AddReActive As System.Windows.Controls.Button

    Friend WithEvents butABB_Mod As System.Windows.Controls.Button

    Friend WithEvents butABB_Del As System.Windows.Controls.Button

    Friend WithEvents butABB_Clear As System.Windows.Controls.Button

    Friend WithEvents cboMTB_Fi As System.Windows.Controls.ComboBox

    Friend WithEvents cboMTB_Quantity As System.Windows.Controls.ComboBox

    Friend WithEvents butMTB_Add As System.Windows.Controls.Button

    Friend WithEvents butMTB_AddReActive As System.Windows.Controls.Button
#End If

    ''' <summary>
    ''' Either check stops the save with a warning, so nothing in molSYS_VAR is changed unless every
    ''' span passes both checks.
    ''' </summary>
    Private Sub btnLuu_Click(sender As Object, e As RoutedEventArgs)
        ' Validation: Check if all spans have major bottom and top bars before saving
        For i As Integer = 1 To molSYS_VAR.Span_Num
            ' Spans are numbered from 1 to Span_Num, and the first uncovered span is the one
            ' reported.
            If Not IsSpanCoveredByMBB(i) Then
                MessageBox.Show(
                    String.Format("Nhịp {0} chưa có thép chính đáy. Vui lòng bổ sung trước khi lưu.", i),
                    "Thiếu thép chính đáy",
                    MessageBoxButton.OK,
                    MessageBoxImage.Warning)
                ' Returning here leaves the window open so the user can add the missing bars and
                ' save again.
                Return
            End If
        Next

        ' This pass runs only after every span has passed the bottom-bar check.
        For i As Integer = 1 To molSYS_VAR.Span_Num
            If Not IsSpanCoveredByMTB(i) Then
                MessageBox.Show(
                    String.Format("Nhịp {0} chưa có thép chính mũ. Vui lòng bổ sung trước khi lưu.", i),
                    "Thiếu thép chính mũ",
                    MessageBoxButton.OK,
                    MessageBoxImage.Warning)
                Return
            End If
        Next

        ' The span being edited becomes the source for the stirrup copy below.
        Dim temp As Integer = _currentSpan

        ' The loop also visits the source span itself, which copies its values onto themselves.
        ' With 3 spans and span 2 current, spans 1 and 3 take span 2's stirrup values.
        For index As Integer = 1 To molSYS_VAR.Span_Num
            molSYS_VAR.Stirrup_List(index).B_Fi = molSYS_VAR.Stirrup_List(temp).B_Fi
            molSYS_VAR.Stirrup_List(index).C_Distr_Type = molSYS_VAR.Stirrup_List(temp).C_Distr_Type
            molSYS_VAR.Stirrup_List(index).D_A1 = molSYS_VAR.Stirrup_List(temp).D_A1
            molSYS_VAR.Stirrup_List(index).E_A2 = molSYS_VAR.Stirrup_List(temp).E_A2
            molSYS_VAR.Stirrup_List(index).F_Type_ID = molSYS_VAR.Stirrup_List(temp).F_Type_ID
        Next

        ' Copy slab shaping settings from first span to all other spans
        For i As Integer = 2 To molSYS_VAR.Span_Num
            ' Left slab settings
            molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable = molSYS_VAR.Span_List(1).C_Slab.A_Left.A_Enable
            ' The loop starts at 2 because span 1 is the source. With a single span it does
            ' nothing.
            molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf = molSYS_VAR.Span_List(1).C_Slab.A_Left.B_Hf
            molSYS_VAR.Span_List(i).C_Slab.A_Left.C_Cf = molSYS_VAR.Span_List(1).C_Slab.A_Left.C_Cf
            ' Right slab settings
            molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable = molSYS_VAR.Span_List(1).C_Slab.B_Right.A_Enable
            ' Right-side slab values are copied from span 1 the same way as the left side.
            molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf = molSYS_VAR.Span_List(1).C_Slab.B_Right.B_Hf
            molSYS_VAR.Span_List(i).C_Slab.B_Right.C_Cf = molSYS_VAR.Span_List(1).C_Slab.B_Right.C_Cf
        Next

        ' Sync to _data before setting ResultData
        CollectFromGlobals()
        ResultData = _data

        ' The true result is what the caller's ShowDialog receives, and it tells the caller to
        ' read ResultData.
        DialogResult = True
        Close()
    End Sub

    ''' <summary>
    ''' ResultData is not assigned on this path, and any edits already made to molSYS_VAR are not
    ''' rolled back here.
    ''' </summary>
    Private Sub btnHuy_Click(sender As Object, e As RoutedEventArgs)
        DialogResult = False
        Close()
    End Sub

    ' =====================================================================
    '  PRIVATE HELPERS
    ' =====================================================================
    Private Sub SelectComboByValue(cbo As ComboBox, value As String)
        ' With no ItemsSource the current selection stays as it is.
        If cbo.ItemsSource Is Nothing Then Return
        ' Pairs each item with its position and takes the first exact match, so duplicate texts
        ' resolve to the earliest one. For example, items "6", "8", "10" with value "8" give index
        ' 1.
        Dim idx = CType(cbo.ItemsSource, IEnumerable(Of String)) _
                      .Select(Function(s, i) New With {.s = s, .i = i}) _
                      .FirstOrDefault(Function(x) x.s = value)?.i
        ' When nothing matches, idx is Nothing and the selection stays unchanged rather than being
        ' cleared.
        If idx.HasValue Then cbo.SelectedIndex = idx.Value
    End Sub

End Class
End Namespace
