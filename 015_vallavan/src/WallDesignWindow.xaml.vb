' The window edits one WallDesignData: Window_Loaded fills the diameter and spacing combo boxes,
' copies the data's fields into the controls while _isLoading is set, then fixes panel visibility
' and draws a first preview. The change handlers redraw a cross-section of the wall on cnvPreview
' from the live control values, not from _data, so the preview shows unsaved input. SaveToData
' copies every control back into the data with Val parsing and marks it designed. Save ends the
' dialog with DialogResult True. Draw saves, then passes the data and two grid settings to the 3D
' drawing routine. Close asks for confirmation only while nothing has been saved.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports vallavan.BE_NUOC_3D

''' <summary>
''' ═══════════════════════════════════════════════════════
'''  WallDesignWindow — Cửa sổ thiết kế vách bể nước/Hố ga
''' 
'''  • 1 WallDesignData / vách trong danh sách
'''  • Load ComboBox Fa → giá trị từ data
'''  • Preview real-time trên Canvas
'''  • Nút: Lưu | Vẽ bản vẽ | Đóng
''' </summary>
Partial Public Class WallDesignWindow
    Inherits Window

    ''' <summary>
    ''' Read once by LoadFromData and written by SaveToData; the preview never reads it except for
    ''' VatLieu.
    ''' </summary>
    Private _data As WallDesignData
    Private _grid As TankGridSystem
    ''' <summary>
    ''' True only inside Window_Loaded while controls are filled, so the guarded handlers skip one
    ''' redraw per assigned field.
    ''' </summary>
    Private _isLoading As Boolean = False
    ''' <summary>
    ''' Set by Save or Draw and never cleared, so edits made after a Draw close without the unsaved
    ''' prompt.
    ''' </summary>
    Private _saved As Boolean = False

    ' ═══ Danh sách Ø và Khoảng cách (thép vách, không phải tường) ═══
    Private ReadOnly DK_List() As String =
        {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "32", "40"}
    ''' <summary>
    ''' Spacing choices fill FA1, FA2 and FA4 only; FA3's spacing combo keeps its own two items,
    ''' read by index as "A" or "2A".
    ''' </summary>
    Private ReadOnly KC_List() As String =
        {"100", "150", "200", "250", "300", "350", "400", "450", "500", "550", "600"}

    ''' <summary>
    ''' data is edited in place by SaveToData. grid supplies NorlazoVeThep and TyLeBanVe for the
    ''' drawing routine.
    ''' </summary>
    Public Sub New(data As WallDesignData, grid As TankGridSystem)
        InitializeComponent()
        _data = data
        _grid = grid
    End Sub

    ' ════════════════════════════════════════════════════
    '  KHỞI TẠO + LOAD DỮ LIỆU
    ' ════════════════════════════════════════════════════

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        _isLoading = True

        ' Items must exist before LoadFromData, because SelectCombo matches stored strings against
        ' the list and does nothing on an empty combo.
        InitComboBoxes()
        LoadFromData()

        _isLoading = False

        ' Cập nhật trạng thái hiển thị (sau _isLoading = False)
        UpdateVatVisibility()
        ' Runs after _isLoading is cleared. UpdateVatVisibility also unchecks the hidden checkbox,
        ' so an edge wall loaded with V_NAP_NGOAI checked shows it cleared, and a later save
        ' stores False.
        UpdateMaterialVisibility()

        ' If the canvas has not been laid out yet, DrawPreview exits on its size check and
        ' cnvPreview_SizeChanged draws once the size is known.
        DrawPreview()
    End Sub

    ''' <summary>
    ''' Each combo is cleared before filling, so a second call does not duplicate items.
    ''' </summary>
    Private Sub InitComboBoxes()
        ' Ø: tên hiển thị (6, 8, 10...) — giá trị ghi vào _data là tên
        Dim fas_dk = {cob_FA1_V, cob_FA2_V, cob_FA3_V, cob_FA4_V}
        For Each cob In fas_dk
            cob.Items.Clear()
            For Each dk In DK_List
                cob.Items.Add(dk)
            Next
        Next
        ' Khoảng cách
        Dim fas_kc = {cob_FA1_V_a, cob_FA2_V_a, cob_FA4_V_a}
        For Each cob In fas_kc
            cob.Items.Clear()
            For Each kc In KC_List
                cob.Items.Add(kc)
            Next
        Next
    End Sub

    Private Sub LoadFromData()
        Dim d = _data

        ' Thông tin chung
        txt_Ten_V.Text = d.Ten_V
        ' Format "0" shows whole numbers only, e.g. 1234.6 appears as "1235", and saving stores
        ' the rounded text value.
        txt_L_V.Text = d.L_V.ToString("0")
        txt_SL_V.Text = d.SL_V.ToString()
        ' Any LOAI_VACH other than exactly "Vách giữa" selects index 0, the edge wall.
        cob_LOAI_VACH.SelectedIndex = If(d.LOAI_VACH = "Vách giữa", 1, 0)

        ' Vách
        txt_CDN_V.Text = d.CDN_V.ToString("0")
        txt_CDD_V.Text = d.CDD_V.ToString("0")
        chb_H_NAP_V.IsChecked = d.cH_NAP_V
        chb_ThepCho.IsChecked = d.cThepCho
        txt_H_NAP_V.Text = d.H_NAP_V.ToString("0")
        txt_H_DAY_V.Text = d.H_DAY_V.ToString("0")
        txt_B_THANH_V.Text = d.B_THANH_V.ToString("0")

        ' Nách
        chb_V_NAP_TRONG.IsChecked = d.cV_NAP_TRONG
        txt_V_NAP_TRONG.Text = d.V_NAP_TRONG.ToString("0")
        chb_V_NAP_NGOAI.IsChecked = d.cV_NAP_NGOAI
        txt_V_NAP_NGOAI.Text = d.V_NAP_NGOAI.ToString("0")
        chb_V_DAY_TRONG.IsChecked = d.cV_DAY_TRONG
        txt_V_DAY_TRONG.Text = d.V_DAY_TRONG.ToString("0")
        chv_V_DAY_NGOAI.IsChecked = d.cV_DAY_NGOAI
        txt_V_DAY_NGOAI.Text = d.V_DAY_NGOAI.ToString("0")

        ' Tai day
        chb_TAI_DAY.IsChecked = d.cTAI_DAY
        txt_TAI_DAY.Text = d.TAI_DAY.ToString("0")

        ' Vật liệu
        txt_Mach_Ngung_tren.Text = d.Mach_Ngung_tren.ToString("0")
        txt_Mach_Ngung_duoi.Text = d.Mach_Ngung_duoi.ToString("0")
        chb_MotLopThep.IsChecked = d.cMotLopThep

        ' Thép — load ø (list item = số string) và cách (list item = chuỗi số)
        SelectCombo(cob_FA1_V, d.FA1_V)
        SelectCombo(cob_FA1_V_a, d.FA1_V_a)
        SelectCombo(cob_FA2_V, d.FA2_V)
        SelectCombo(cob_FA2_V_a, d.FA2_V_a)
        SelectCombo(cob_FA3_V, d.FA3_V)
        ' Any FA3_V_a other than "2A" shows index 0 and saves back as "A".
        cob_FA3_V_a.SelectedIndex = If(d.FA3_V_a = "2A", 1, 0)
        SelectCombo(cob_FA4_V, d.FA4_V)
        SelectCombo(cob_FA4_V_a, d.FA4_V_a)

        ' Thép vát góc
        chb_THEP_VAT_GOC.IsChecked = d.cTHEP_VAT_GOC
        ' The corner-bar combos are editable only while corner bars are on, matching what
        ' OnVatChanged enforces later.
        cob_FA4_V.IsEnabled = d.cTHEP_VAT_GOC
        cob_FA4_V_a.IsEnabled = d.cTHEP_VAT_GOC

        ' Title
        lblTitle.Text = "🔧 Thiết kế — " & d.Ten_V
        lblType.Text = "(" & d.LOAI_VACH & " — " & d.VatLieu & ")"
    End Sub

    ''' <summary>Ẩn thép/móc neo/mạch ngừng nếu VatLieu = Gạch</summary>
    Private Sub UpdateMaterialVisibility()
        ' Exact string match on "Gạch"; any other material keeps the rebar and joint panel
        ' visible. Checked only at load.
        pnl_ThepVaMachNgung.Visibility = If(_data.VatLieu = "Gạch",
                                             Visibility.Collapsed, Visibility.Visible)
    End Sub


    ''' <summary>
    ''' Linear scan comparing each item's text. The first match wins, no match selects index 0, and
    ''' an empty combo keeps its selection.
    ''' </summary>
    Private Sub SelectCombo(cob As ComboBox, val As String)
        For i = 0 To cob.Items.Count - 1
            If cob.Items(i).ToString() = val Then
                cob.SelectedIndex = i : Return
            End If
        Next
        If cob.Items.Count > 0 Then cob.SelectedIndex = 0
    End Sub

    Private Sub SaveToData()
        Dim d = _data
        d.Ten_V = txt_Ten_V.Text.Trim()
        ' Val reads the leading number and ignores the rest, so "12mm" saves 12 and "abc" or ""
        ' saves 0.
        d.L_V = Val(txt_L_V.Text)
        ' Only text that parses as an integer is kept. "2.5", "" or "x" save 1 instead.
        d.SL_V = CInt(If(Integer.TryParse(txt_SL_V.Text, 0),
                 Val(txt_SL_V.Text), 1))
        ' Any index other than 1, including -1 for no selection, saves "Vách biên".
        d.LOAI_VACH = If(cob_LOAI_VACH.SelectedIndex = 1, "Vách giữa", "Vách biên")

        d.CDN_V = Val(txt_CDN_V.Text)
        d.CDD_V = Val(txt_CDD_V.Text)
        d.cH_NAP_V = chb_H_NAP_V.IsChecked.GetValueOrDefault()
        d.cThepCho = chb_ThepCho.IsChecked.GetValueOrDefault()
        d.H_NAP_V = Val(txt_H_NAP_V.Text)
        d.H_DAY_V = Val(txt_H_DAY_V.Text)
        d.B_THANH_V = Val(txt_B_THANH_V.Text)

        ' Chamfer sizes are stored even when their checkbox is off; the c-prefixed flag decides
        ' whether they apply.
        d.cV_NAP_TRONG = chb_V_NAP_TRONG.IsChecked.GetValueOrDefault()
        d.V_NAP_TRONG = Val(txt_V_NAP_TRONG.Text)
        d.cV_NAP_NGOAI = chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault()
        d.V_NAP_NGOAI = Val(txt_V_NAP_NGOAI.Text)
        d.cV_DAY_TRONG = chb_V_DAY_TRONG.IsChecked.GetValueOrDefault()
        d.V_DAY_TRONG = Val(txt_V_DAY_TRONG.Text)
        d.cV_DAY_NGOAI = chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault()
        d.V_DAY_NGOAI = Val(txt_V_DAY_NGOAI.Text)
        d.cTAI_DAY = chb_TAI_DAY.IsChecked.GetValueOrDefault()
        d.TAI_DAY = Val(txt_TAI_DAY.Text)

        d.Mach_Ngung_tren = Val(txt_Mach_Ngung_tren.Text)
        d.Mach_Ngung_duoi = Val(txt_Mach_Ngung_duoi.Text)
        d.cMotLopThep = chb_MotLopThep.IsChecked.GetValueOrDefault()

        ' Thép — đọc SelectedItem trực tiếp (items = string từ InitComboBoxes)
        d.FA1_V = ComboVal(cob_FA1_V)
        d.FA1_V_a = ComboVal(cob_FA1_V_a)
        d.FA2_V = ComboVal(cob_FA2_V)
        d.FA2_V_a = ComboVal(cob_FA2_V_a)
        d.FA3_V = ComboVal(cob_FA3_V)
        d.FA3_V_a = If(cob_FA3_V_a.SelectedIndex = 1, "2A", "A")
        d.FA4_V = ComboVal(cob_FA4_V)
        d.FA4_V_a = ComboVal(cob_FA4_V_a)

        d.cTHEP_VAT_GOC = chb_THEP_VAT_GOC.IsChecked.GetValueOrDefault()
        ' The figure scale is reset to 1 on every save, whatever the data held.
        d.TY_LE_HINH = 1

        ' Marked designed on every save, with no check on the values.
        d.IsDesigned = True
    End Sub

    Private Function ComboVal(cob As ComboBox) As String
        If cob.SelectedItem Is Nothing Then Return ""
        Return cob.SelectedItem.ToString()
    End Function

    ' ════════════════════════════════════════════════════
    '  XỬ LÝ DỮ LIỆU HIỆN TẠI
    '  (Mỗi lần thay đổi thông số → vẽ lại hình)
    ' ════════════════════════════════════════════════════

    Private Sub cob_LOAI_VACH_Changed(sender As Object, e As SelectionChangedEventArgs)
        ' Loading already ends with its own visibility update and draw.
        If _isLoading Then Exit Sub
        UpdateVatVisibility()
        DrawPreview()
    End Sub

    ''' <summary>
    ''' Keeps each option's input enabled only while its checkbox is on, then redraws. It runs
    ''' during loading too, and only the redraw is skipped then.
    ''' </summary>
    Private Sub OnVatChanged(sender As Object, e As RoutedEventArgs)

        txt_H_NAP_V.IsEnabled = chb_H_NAP_V.IsChecked.GetValueOrDefault()

        ' ChbThepCho ẩn khi ChbHNap bật
        Dim hNapOn As Boolean = chb_H_NAP_V.IsChecked.GetValueOrDefault()
        chb_ThepCho.Visibility = If(hNapOn, Visibility.Collapsed, Visibility.Visible)
        ' With a top slab the ThepCho option is hidden and unchecked, so a save through this path
        ' never stores both flags on.
        If hNapOn AndAlso chb_ThepCho.IsChecked.GetValueOrDefault() Then
            chb_ThepCho.IsChecked = False ' reset
        End If

        txt_V_NAP_TRONG.IsEnabled = chb_V_NAP_TRONG.IsChecked.GetValueOrDefault()
        txt_V_NAP_NGOAI.IsEnabled = chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault()
        txt_V_DAY_TRONG.IsEnabled = chb_V_DAY_TRONG.IsChecked.GetValueOrDefault()
        txt_V_DAY_NGOAI.IsEnabled = chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault()
        txt_TAI_DAY.IsEnabled = chb_TAI_DAY.IsChecked.GetValueOrDefault()
        ' The Nothing checks let the handler run while these controls do not exist yet.
        If cob_FA4_V IsNot Nothing Then
            Dim on4 = chb_THEP_VAT_GOC.IsChecked.GetValueOrDefault()
            cob_FA4_V.IsEnabled = on4
            cob_FA4_V_a.IsEnabled = on4
        End If
        ' Khóa FA3 khi MotLopThep
        If chb_MotLopThep IsNot Nothing Then
            ' One-layer mode only disables the FA3 inputs. Their selections remain and are still
            ' saved.
            Dim lopOn = chb_MotLopThep.IsChecked.GetValueOrDefault()
            lbl_FA3.IsEnabled = Not lopOn
            pnl_FA3.IsEnabled = Not lopOn
        End If
        If Not _isLoading Then DrawPreview()
    End Sub

    Private Sub OnParamChanged(sender As Object, e As TextChangedEventArgs)

        If _isLoading Then Exit Sub
        DrawPreview()
    End Sub

    Private Sub OnParamChangedCob(sender As Object, e As SelectionChangedEventArgs)

        If _isLoading Then Exit Sub
        DrawPreview()
    End Sub

    ''' <summary>
    ''' No _isLoading guard here; DrawPreview's own size check handles early or tiny layouts.
    ''' </summary>
    Private Sub cnvPreview_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        DrawPreview()
    End Sub

    ' ════════════════════════════════════════════════════
    '  VẼ PREVIEW TRÊN CANVAS
    ' ════════════════════════════════════════════════════

    Private Sub UpdateVatVisibility()
        ' Shows the outer top chamfer only for a middle wall and the bottom projection only for an
        ' edge wall. The hidden option is unchecked so its value is not saved as active.
        Dim isVG As Boolean = cob_LOAI_VACH.SelectedIndex = 1 ' 0=Vách biên, 1=Vách giữa

        ' Vách biên: ChbTaiDay   — ẩn ChbAPNgoai; Vách giữa: ngược lại
        pnl_V_NAP_NGOAI.Visibility = If(isVG, Visibility.Visible, Visibility.Collapsed)
        pnl_TAI_DAY.Visibility = If(Not isVG, Visibility.Visible, Visibility.Collapsed)

        ' Reset checkbox ẩn => uncheck để tránh data dư
        If isVG Then
            chb_TAI_DAY.IsChecked = False
        Else
            chb_V_NAP_NGOAI.IsChecked = False
        End If
    End Sub
    ''' <summary>
    ''' Clears the canvas, builds outline points in model units from the current controls, scales X
    ''' and Y separately to fit, and draws lines. Any exception is swallowed, leaving whatever was
    ''' drawn so far.
    ''' </summary>
    Private Sub DrawPreview()
        Try
            '1. Xóa đối tượng cũ trên canvas
            cnvPreview.Children.Clear()
            Dim cw = cnvPreview.ActualWidth
            Dim ch = cnvPreview.ActualHeight
            ' Below 30 pixels the margin ivg would leave no drawing room.
            If cw < 30 OrElse ch < 30 Then Exit Sub

            Dim b_THANH_V = Val(txt_B_THANH_V.Text)
            Dim cdd_v = Val(txt_CDD_V.Text)
            Dim h_nap_v = Val(txt_H_NAP_V.Text)
            Dim h_day_v = Val(txt_H_DAY_V.Text)
            ' Unchecked chamfers and projection count as 0, so their points collapse onto the
            ' neighbouring corner.
            Dim v_nap_trong = If(chb_V_NAP_TRONG.IsChecked.GetValueOrDefault(), Val(txt_V_NAP_TRONG.Text), 0)
            Dim v_nap_ngoai = If(chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault(), Val(txt_V_NAP_NGOAI.Text), 0)
            Dim v_day_trong = If(chb_V_DAY_TRONG.IsChecked.GetValueOrDefault(), Val(txt_V_DAY_TRONG.Text), 0)
            Dim v_day_ngoai = If(chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault(), Val(txt_V_DAY_NGOAI.Text), 0)
            Dim tai_day = If(chb_TAI_DAY.IsChecked.GetValueOrDefault(), Val(txt_TAI_DAY.Text), 0)
            Dim b_nap_v = chb_H_NAP_V.IsChecked.GetValueOrDefault() 'H nap ?

            ' Without a positive thickness and height there is no wall to draw.
            If b_THANH_V <= 0 OrElse cdd_v <= 0 Then Exit Sub
            Dim is_vach_giua = cob_LOAI_VACH.SelectedIndex = 1 'vach giua
            ' PX is the fixed side length drawn out from the wall. The middle-wall outline spans
            ' 2*PX + thickness. ivg is the margin added on both axes.
            Dim PX As Double = 700
            Dim ivg As Double = 30

            Dim brush_kich_thuoc As New SolidColorBrush(Color.FromRgb(230, 140, 40))
            Dim brush_duong_chinh As New SolidColorBrush(Color.FromRgb(150, 170, 190))
            ' Indices 1 to 16 are used; index 0 stays unused.
            Dim ivx(16), ivy(16) As Double 'danh sách điểm
            Dim ivh_tong As Double = 0

            ' Middle wall: points run clockwise from the top-left. Example: h_nap 200, cdd 3000,
            ' h_day 300, b 250 gives ivx(2)=1650 and a bottom at y=3500.
            If is_vach_giua Then
                '1. Xác định các điểm
                ivx(1) = 0 : ivy(1) = 0
                ivx(2) = 2 * PX + b_THANH_V : ivy(2) = 0
                ivx(3) = ivx(2) : ivy(3) = h_nap_v
                ivx(4) = PX + b_THANH_V + v_nap_trong : ivy(4) = h_nap_v
                ivx(5) = PX + b_THANH_V : ivy(5) = h_nap_v + v_nap_trong
                ivx(6) = PX + b_THANH_V : ivy(6) = h_nap_v + cdd_v - v_day_trong
                ivx(7) = PX + b_THANH_V + v_day_trong : ivy(7) = h_nap_v + cdd_v
                ivx(8) = ivx(2) : ivy(8) = h_nap_v + cdd_v
                ivx(9) = ivx(2) : ivy(9) = h_nap_v + cdd_v + h_day_v
                ivx(10) = 0 : ivy(10) = ivy(9)
                ivx(11) = 0 : ivy(11) = h_nap_v + cdd_v
                ivx(12) = PX - v_day_ngoai : ivy(12) = h_nap_v + cdd_v
                ivx(13) = PX : ivy(13) = h_nap_v + cdd_v - v_day_ngoai
                ivx(14) = PX : ivy(14) = h_nap_v + v_nap_ngoai
                ivx(15) = PX - v_nap_ngoai : ivy(15) = h_nap_v
                ivx(16) = 0 : ivy(16) = h_nap_v
                ivh_tong = h_nap_v + cdd_v + h_day_v ' chiều cao tổng
                ' Without a top slab the top points move onto y=0 at the wall faces. Points 2 to 5
                ' sit at x=PX+b and points 1, 15 and 16 at x=PX, so the top becomes a segment one
                ' thickness wide.
                If Not b_nap_v Then
                    ivy(3) = ivy(2)
                    ivy(4) = ivy(2) : ivy(5) = ivy(2)
                    ivy(14) = ivy(1) : ivy(15) = ivy(1)
                    ivy(16) = ivy(1)
                    ivx(2) = ivx(5)
                    ivx(3) = ivx(5)
                    ivx(4) = ivx(5)

                    ivx(1) = ivx(14)
                    ivx(16) = ivx(14)
                    ivx(15) = ivx(14)
                End If
            Else
                '2. Xác định các điểm VB
                ivx(1) = 0 : ivy(1) = h_nap_v + cdd_v + h_day_v
                ivx(2) = tai_day + b_THANH_V + PX : ivy(2) = ivy(1)
                ivx(3) = ivx(2) : ivy(3) = h_nap_v + cdd_v
                ivx(4) = tai_day + b_THANH_V + v_day_trong : ivy(4) = h_nap_v + cdd_v
                ivx(5) = tai_day + b_THANH_V : ivy(5) = h_nap_v + cdd_v - v_day_trong
                ivx(6) = tai_day + b_THANH_V : ivy(6) = h_nap_v + v_nap_trong
                ivx(7) = tai_day + b_THANH_V + v_nap_trong : ivy(7) = h_nap_v
                ivx(8) = tai_day + b_THANH_V + PX : ivy(8) = h_nap_v
                ivx(9) = ivx(8) : ivy(9) = 0
                ivx(10) = tai_day : ivy(10) = 0
                ivx(11) = tai_day : ivy(11) = h_nap_v + cdd_v - v_day_ngoai
                ivx(12) = tai_day - v_day_ngoai : ivy(12) = h_nap_v + cdd_v
                ivx(13) = 0.0 : ivy(13) = h_nap_v + cdd_v
                ivh_tong = h_nap_v + cdd_v + h_day_v ' chiều cao tổng
                ' Without a top slab, points 6 to 9 collapse onto the inner face at y=0, so the
                ' top edge runs from x=tai_day to tai_day+b.
                If Not b_nap_v Then
                    ivy(6) = ivy(9) : ivy(7) = ivy(9) : ivy(8) = ivy(9)
                    ivx(7) = ivx(6) : ivx(8) = ivx(6) : ivx(9) = ivx(6)
                End If
            End If
            'kiểm tra tỉ lệ
            If ivh_tong <= 0 OrElse b_THANH_V <= 0 Then Exit Sub

            'tính hệ số ❗khi vẽ ta cũng +IVG và khi ghi ta trừ
            Dim ivh = (cw - ivg) / (2 * PX + b_THANH_V + ivg)
            Dim ivi = (ch - ivg) / (ivh_tong + ivg)

            '1. Vẽ chi tiết
            Dim ivk = Function(ax As Double, ay As Double) As Point
                          ' Adds ivg before scaling. With the example above, x=0 maps to 12.5 and
                          ' x=1650 maps to 700, exactly cw - ivg, so the right margin is ivg
                          ' pixels.
                          Return New Point((ivg + ax) * ivh, (ivg + ay) * ivi)
                      End Function
            '3. Vẽ kích thước
            If is_vach_giua Then
                ' Thin lines mark the cut ends of the slabs at x=0 and the far side; thick lines
                ' trace the concrete outline.
                AddLine(ivk(ivx(2), ivy(2)), ivk(ivx(3), ivy(3)), brush_duong_chinh, 1.5)
                AddLine(ivk(ivx(8), ivy(8)), ivk(ivx(9), ivy(9)), brush_duong_chinh, 1.5)
                AddLine(ivk(ivx(10), ivy(10)), ivk(ivx(11), ivy(11)), brush_duong_chinh, 1.5)
                AddLine(ivk(ivx(16), ivy(16)), ivk(ivx(1), ivy(1)), brush_duong_chinh, 1.5)

                '2. Vẽ khung VG
                AddLine(ivk(ivx(1), ivy(1)), ivk(ivx(2), ivy(2)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(3), ivy(3)), ivk(ivx(4), ivy(4)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(4), ivy(4)), ivk(ivx(5), ivy(5)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(5), ivy(5)), ivk(ivx(6), ivy(6)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(6), ivy(6)), ivk(ivx(7), ivy(7)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(7), ivy(7)), ivk(ivx(8), ivy(8)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(9), ivy(9)), ivk(ivx(10), ivy(10)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(11), ivy(11)), ivk(ivx(12), ivy(12)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(12), ivy(12)), ivk(ivx(13), ivy(13)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(13), ivy(13)), ivk(ivx(14), ivy(14)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(14), ivy(14)), ivk(ivx(15), ivy(15)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(15), ivy(15)), ivk(ivx(16), ivy(16)), brush_kich_thuoc, 2.5)
            Else
                ' Only the two right-hand cut edges are thin; the rest of the closed outline is
                ' thick.
                AddLine(ivk(ivx(2), ivy(2)), ivk(ivx(3), ivy(3)), brush_duong_chinh, 1.5)
                AddLine(ivk(ivx(8), ivy(8)), ivk(ivx(9), ivy(9)), brush_duong_chinh, 1.5)
                AddLine(ivk(ivx(1), ivy(1)), ivk(ivx(2), ivy(2)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(3), ivy(3)), ivk(ivx(4), ivy(4)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(4), ivy(4)), ivk(ivx(5), ivy(5)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(5), ivy(5)), ivk(ivx(6), ivy(6)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(6), ivy(6)), ivk(ivx(7), ivy(7)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(7), ivy(7)), ivk(ivx(8), ivy(8)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(9), ivy(9)), ivk(ivx(10), ivy(10)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(10), ivy(10)), ivk(ivx(11), ivy(11)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(11), ivy(11)), ivk(ivx(12), ivy(12)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(12), ivy(12)), ivk(ivx(13), ivy(13)), brush_kich_thuoc, 2.5)
                AddLine(ivk(ivx(13), ivy(13)), ivk(ivx(1), ivy(1)), brush_kich_thuoc, 2.5)
            End If
            'Thép vát gốc
            If chb_THEP_VAT_GOC.IsChecked.GetValueOrDefault() Then
                Dim brush_thep As New SolidColorBrush(Color.FromRgb(80, 220, 160))
                If is_vach_giua Then
                    If b_nap_v AndAlso chb_V_NAP_TRONG.IsChecked.GetValueOrDefault() AndAlso v_nap_trong > 0 Then
                        AddLine(ivk(ivx(4), ivy(4)), ivk(ivx(5), ivy(5)), brush_thep, 3)
                    End If
                    If chb_V_DAY_TRONG.IsChecked.GetValueOrDefault() AndAlso v_day_trong > 0 Then
                        AddLine(ivk(ivx(6), ivy(6)), ivk(ivx(7), ivy(7)), brush_thep, 3)
                    End If

                    If b_nap_v AndAlso chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault() AndAlso v_nap_ngoai > 0 Then
                        AddLine(ivk(ivx(14), ivy(14)), ivk(ivx(15), ivy(15)), brush_thep, 3)
                    End If
                    If chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault() AndAlso v_day_ngoai > 0 Then
                        AddLine(ivk(ivx(12), ivy(12)), ivk(ivx(13), ivy(13)), brush_thep, 3)

                    End If
                Else
                    If chb_V_DAY_TRONG.IsChecked.GetValueOrDefault() AndAlso v_day_trong > 0 Then
                        AddLine(ivk(ivx(4), ivy(4)), ivk(ivx(5), ivy(5)), brush_thep, 3)
                    End If
                    If b_nap_v AndAlso chb_V_NAP_TRONG.IsChecked.GetValueOrDefault() AndAlso v_nap_trong > 0 Then
                        AddLine(ivk(ivx(6), ivy(6)), ivk(ivx(7), ivy(7)), brush_thep, 3)
                    End If
                    'tài đặt = 0 thì bỏ qua vát
                    If chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault() AndAlso v_day_ngoai > 0 AndAlso tai_day > v_day_ngoai Then
                        AddLine(ivk(ivx(11), ivy(11)), ivk(ivx(12), ivy(12)), brush_thep, 3)
                    End If
                End If
            End If

        Catch : End Try
    End Sub


    ''' <summary>
    ''' Adds one WPF line in canvas pixels; the caller has already mapped it through ivk.
    ''' </summary>
    Private Sub AddLine(p1 As Point, p2 As Point, brush As SolidColorBrush, thickness As Double)
        Dim ln = New Shapes.Line With {
            .X1 = p1.X, .Y1 = p1.Y, .X2 = p2.X, .Y2 = p2.Y, .Stroke = brush, .StrokeThickness = thickness
        }
        cnvPreview.Children.Add(ln)
    End Sub

    ' ════════════════════════════════════════════════════
    '  NÚT LƯU / VẼ / ĐÓNG
    ' ════════════════════════════════════════════════════

    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' If SaveToData throws, the message is shown and the window stays open, though fields
            ' assigned before the failure are already changed.
            SaveToData()
            _saved = True
            ' Setting DialogResult ends the modal dialog with True.
            DialogResult = True
        Catch ex As Exception
            MessageBox.Show("Lỗi khi lưu: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnDraw_Click(sender As Object, e As RoutedEventArgs)
        ' This save is outside any Try, so a parsing or drawing exception here propagates to the
        ' caller.
        SaveToData()
        _saved = True

        ' The window steps aside while the drawing routine picks its point and comes back after
        ' it, still modal. The window stays open afterwards and DialogResult is not set.
        Using ui = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.StartUserInteraction(Me)
            ' The drawing routine receives the same data object that SaveToData just updated.
            WallDrawModule_Be3D.VeVachBe_3D(_data, _grid.NorlazoVeThep, _grid.TyLeBanVe)
        End Using
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs)
        ' The unsaved prompt appears only before any Save or Draw; answering No keeps the window
        ' open.
        If Not _saved Then
            Dim r = MessageBox.Show("Chưa lưu thiết kế. Đóng?", "Xác nhận",
                                    MessageBoxButton.YesNo, MessageBoxImage.Question)
            If r <> MessageBoxResult.Yes Then Exit Sub
        End If
        ' Close leaves DialogResult unset, so a caller using ShowDialog gets False even after Draw
        ' has saved the data.
        Close()
    End Sub

End Class
