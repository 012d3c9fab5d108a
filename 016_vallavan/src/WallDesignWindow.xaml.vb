' Edits one wall's design record in a WPF dialog and keeps a scaled cross-section preview in step
' with the form. On load, the record passed to the constructor is copied into the controls under
' the _isLoading flag, the visibility rules are applied, and the preview is drawn once. After
' that, the text, check and selection handlers redraw it on each change. Save writes the control
' values back into the same record and ends the dialog with a true result; Draw also writes them
' back, then hands the record and two grid settings to a drawing routine without closing. _saved
' decides whether Close asks for confirmation.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media

Public Class WallDesignWindow
    Inherits Window

    ''' <summary>
    ''' LoadFromData reads from this object and SaveToData writes the edited values back into its
    ''' members.
    ''' </summary>
    Private _data As BE_NUOC_3D.WallDesignData
    ''' <summary>
    ''' Read only in btnDraw_Click, for the two settings passed to the drawing routine.
    ''' </summary>
    Private _grid As BE_NUOC_3D.TankGridSystem
    ''' <summary>
    ''' True while Window_Loaded fills the controls. The text and selection handlers check it so
    ''' that filling each field does not trigger a redraw.
    ''' </summary>
    Private _isLoading As Boolean = False
    ''' <summary>
    ''' Set by Save or Draw. Once it is true, Close skips the unsaved-changes prompt, even if fields
    ''' were edited afterwards.
    ''' </summary>
    Private _saved As Boolean = False

    ''' <summary>
    ''' Choices for the four FA*_V combo boxes. Stored values are matched against these strings
    ''' exactly, so a value not in the list falls back to the first entry.
    ''' </summary>
    Private ReadOnly DK_List As String() = {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "32", "40"}
    ''' <summary>
    ''' Choices for the FA1, FA2 and FA4 _a combo boxes. cob_FA3_V_a is not filled here and is read
    ''' and written by index instead.
    ''' </summary>
    Private ReadOnly KC_List As String() = {"100", "150", "200", "250", "300", "350", "400", "450", "500", "550", "600"}

    Public Sub New(data As BE_NUOC_3D.WallDesignData, grid As BE_NUOC_3D.TankGridSystem)
        InitializeComponent()
        _data = data
        _grid = grid
    End Sub

    ''' <summary>
    ''' Order matters here. The combo boxes must hold their items before LoadFromData can select
    ''' stored values, and the flag is cleared only after every field is set. UpdateVatVisibility
    ''' then runs with the handlers live and may clear a checkbox that loaded as checked but belongs
    ''' to the hidden wall type. The single DrawPreview at the end draws the settled state.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        _isLoading = True
        InitComboBoxes()
        LoadFromData()
        _isLoading = False
        UpdateVatVisibility()
        UpdateMaterialVisibility()
        DrawPreview()
    End Sub

    ''' <summary>
    ''' Clearing the items first lets this run again without duplicating entries.
    ''' </summary>
    Private Sub InitComboBoxes()
        For Each cob In {cob_FA1_V, cob_FA2_V, cob_FA3_V, cob_FA4_V}
            cob.Items.Clear()
            For Each dk In DK_List : cob.Items.Add(dk) : Next
        Next
        For Each cob In {cob_FA1_V_a, cob_FA2_V_a, cob_FA4_V_a}
            cob.Items.Clear()
            For Each kc In KC_List : cob.Items.Add(kc) : Next
        Next
    End Sub

    ''' <summary>
    ''' Numbers go through ToString("0"), which rounds to a whole number: a stored 250.6 shows as
    ''' 251, and saving without editing writes back 251. Any LOAI_VACH other than "Vách giữa"
    ''' selects index 0, and FA3_V_a maps "2A" to index 1 and any other value to 0.
    ''' </summary>
    Private Sub LoadFromData()
        With _data
            txt_Ten_V.Text = .Ten_V
            txt_L_V.Text = .L_V.ToString("0")
            txt_SL_V.Text = .SL_V.ToString()
            cob_LOAI_VACH.SelectedIndex = If(.LOAI_VACH = "Vách giữa", 1, 0)
            txt_CDN_V.Text = .CDN_V.ToString("0")
            txt_CDD_V.Text = .CDD_V.ToString("0")
            chb_H_NAP_V.IsChecked = .cH_NAP_V
            chb_ThepCho.IsChecked = .cThepCho
            txt_H_NAP_V.Text = .H_NAP_V.ToString("0")
            txt_H_DAY_V.Text = .H_DAY_V.ToString("0")
            txt_B_THANH_V.Text = .B_THANH_V.ToString("0")
            chb_V_NAP_TRONG.IsChecked = .cV_NAP_TRONG
            txt_V_NAP_TRONG.Text = .V_NAP_TRONG.ToString("0")
            chb_V_NAP_NGOAI.IsChecked = .cV_NAP_NGOAI
            txt_V_NAP_NGOAI.Text = .V_NAP_NGOAI.ToString("0")
            chb_V_DAY_TRONG.IsChecked = .cV_DAY_TRONG
            txt_V_DAY_TRONG.Text = .V_DAY_TRONG.ToString("0")
            chv_V_DAY_NGOAI.IsChecked = .cV_DAY_NGOAI
            txt_V_DAY_NGOAI.Text = .V_DAY_NGOAI.ToString("0")
            chb_TAI_DAY.IsChecked = .cTAI_DAY
            txt_TAI_DAY.Text = .TAI_DAY.ToString("0")
            txt_Mach_Ngung_tren.Text = .Mach_Ngung_tren.ToString("0")
            txt_Mach_Ngung_duoi.Text = .Mach_Ngung_duoi.ToString("0")
            chb_MotLopThep.IsChecked = .cMotLopThep
            SelectCombo(cob_FA1_V, .FA1_V)
            SelectCombo(cob_FA1_V_a, .FA1_V_a)
            SelectCombo(cob_FA2_V, .FA2_V)
            SelectCombo(cob_FA2_V_a, .FA2_V_a)
            SelectCombo(cob_FA3_V, .FA3_V)
            cob_FA3_V_a.SelectedIndex = If(.FA3_V_a = "2A", 1, 0)
            SelectCombo(cob_FA4_V, .FA4_V)
            SelectCombo(cob_FA4_V_a, .FA4_V_a)
            chb_THEP_VAT_GOC.IsChecked = .cTHEP_VAT_GOC
            ' Mirrors the enable rule in OnVatChanged, so the two FA4 boxes start enabled only
            ' when chb_THEP_VAT_GOC is checked.
            cob_FA4_V.IsEnabled = .cTHEP_VAT_GOC
            cob_FA4_V_a.IsEnabled = .cTHEP_VAT_GOC
            lblTitle.Text = "🔧 Thiết kế — " & .Ten_V
            lblType.Text = "(" & .LOAI_VACH & " — " & .VatLieu & ")"
        End With
    End Sub

    ''' <summary>
    ''' Only a VatLieu of exactly "Gạch" hides the steel and joint panel; any other string leaves it
    ''' visible.
    ''' </summary>
    Private Sub UpdateMaterialVisibility()
        pnl_ThepVaMachNgung.Visibility = If(_data.VatLieu = "Gạch", Visibility.Collapsed, Visibility.Visible)
    End Sub

    ''' <summary>
    ''' Does a linear search by each item's ToString text. With no match it selects the first item,
    ''' so an unknown stored value shows as, for example, "6" in a DK_List box and is saved as that.
    ''' An empty combo keeps its current selection.
    ''' </summary>
    Private Sub SelectCombo(cob As ComboBox, val As String)
        For i = 0 To cob.Items.Count - 1
            If cob.Items(i).ToString() = val Then cob.SelectedIndex = i : Exit Sub
        Next
        If cob.Items.Count > 0 Then cob.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Val takes the leading numeric part of the text and yields 0 when there is none, so "12abc"
    ''' saves 12 and a blank box saves 0 without raising an error. TY_LE_HINH is always reset to 1
    ''' and IsDesigned is set to True, whatever they held before.
    ''' </summary>
    Private Sub SaveToData()
        With _data
            .Ten_V = txt_Ten_V.Text.Trim()
            .L_V = Val(txt_L_V.Text)
            ' Text that parses as an Integer is kept through Val. Anything else, such as "2.5" or
            ' a blank box, becomes 1.
            .SL_V = CInt(If(Integer.TryParse(txt_SL_V.Text, 0), Val(txt_SL_V.Text), 1))
            ' Index 1 saves "Vách giữa"; index 0 or no selection (-1) saves "Vách biên".
            .LOAI_VACH = If(cob_LOAI_VACH.SelectedIndex = 1, "Vách giữa", "Vách biên")
            .CDN_V = Val(txt_CDN_V.Text)
            .CDD_V = Val(txt_CDD_V.Text)
            .cH_NAP_V = chb_H_NAP_V.IsChecked.GetValueOrDefault()
            .cThepCho = chb_ThepCho.IsChecked.GetValueOrDefault()
            .H_NAP_V = Val(txt_H_NAP_V.Text)
            .H_DAY_V = Val(txt_H_DAY_V.Text)
            .B_THANH_V = Val(txt_B_THANH_V.Text)
            .cV_NAP_TRONG = chb_V_NAP_TRONG.IsChecked.GetValueOrDefault()
            .V_NAP_TRONG = Val(txt_V_NAP_TRONG.Text)
            .cV_NAP_NGOAI = chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault()
            .V_NAP_NGOAI = Val(txt_V_NAP_NGOAI.Text)
            .cV_DAY_TRONG = chb_V_DAY_TRONG.IsChecked.GetValueOrDefault()
            .V_DAY_TRONG = Val(txt_V_DAY_TRONG.Text)
            .cV_DAY_NGOAI = chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault()
            .V_DAY_NGOAI = Val(txt_V_DAY_NGOAI.Text)
            .cTAI_DAY = chb_TAI_DAY.IsChecked.GetValueOrDefault()
            .TAI_DAY = Val(txt_TAI_DAY.Text)
            .Mach_Ngung_tren = Val(txt_Mach_Ngung_tren.Text)
            .Mach_Ngung_duoi = Val(txt_Mach_Ngung_duoi.Text)
            .cMotLopThep = chb_MotLopThep.IsChecked.GetValueOrDefault()
            .FA1_V = ComboVal(cob_FA1_V)
            .FA1_V_a = ComboVal(cob_FA1_V_a)
            .FA2_V = ComboVal(cob_FA2_V)
            .FA2_V_a = ComboVal(cob_FA2_V_a)
            .FA3_V = ComboVal(cob_FA3_V)
            ' Only two values are possible here, matching the index mapping in LoadFromData.
            .FA3_V_a = If(cob_FA3_V_a.SelectedIndex = 1, "2A", "A")
            .FA4_V = ComboVal(cob_FA4_V)
            .FA4_V_a = ComboVal(cob_FA4_V_a)
            .cTHEP_VAT_GOC = chb_THEP_VAT_GOC.IsChecked.GetValueOrDefault()
            .TY_LE_HINH = 1
            .IsDesigned = True
        End With
    End Sub

    ''' <summary>
    ''' Returns an empty string when nothing is selected, instead of failing on a missing item.
    ''' </summary>
    Private Function ComboVal(cob As ComboBox) As String
        Return If(cob.SelectedItem IsNot Nothing, cob.SelectedItem.ToString(), "")
    End Function

    ''' <summary>
    ''' Changing the wall type changes which options apply, so visibility is updated before the
    ''' redraw.
    ''' </summary>
    Private Sub cob_LOAI_VACH_Changed(sender As Object, e As SelectionChangedEventArgs)
        If _isLoading Then Return
        UpdateVatVisibility()
        DrawPreview()
    End Sub

    ''' <summary>
    ''' Recomputes every enable and visibility rule from the current check states, not just the
    ''' sender's, so any order of clicks leaves the form consistent. During loading it still sets
    ''' the enable states and skips only the redraw.
    ''' </summary>
    Private Sub OnVatChanged(sender As Object, e As RoutedEventArgs)
        txt_H_NAP_V.IsEnabled = chb_H_NAP_V.IsChecked.GetValueOrDefault()
        Dim hNap = chb_H_NAP_V.IsChecked.GetValueOrDefault()
        chb_ThepCho.Visibility = If(hNap, Visibility.Collapsed, Visibility.Visible)
        ' Checking chb_H_NAP_V hides chb_ThepCho and also clears it, so the hidden box cannot be
        ' saved as true.
        If hNap AndAlso chb_ThepCho.IsChecked.GetValueOrDefault() Then chb_ThepCho.IsChecked = False
        txt_V_NAP_TRONG.IsEnabled = chb_V_NAP_TRONG.IsChecked.GetValueOrDefault()
        txt_V_NAP_NGOAI.IsEnabled = chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault()
        txt_V_DAY_TRONG.IsEnabled = chb_V_DAY_TRONG.IsChecked.GetValueOrDefault()
        txt_V_DAY_NGOAI.IsEnabled = chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault()
        txt_TAI_DAY.IsEnabled = chb_TAI_DAY.IsChecked.GetValueOrDefault()
        ' These null checks guard against the handler running before these controls have been
        ' assigned.
        If cob_FA4_V IsNot Nothing Then
            Dim thepVatGoc = chb_THEP_VAT_GOC.IsChecked.GetValueOrDefault()
            cob_FA4_V.IsEnabled = thepVatGoc
            cob_FA4_V_a.IsEnabled = thepVatGoc
        End If
        If chb_MotLopThep IsNot Nothing Then
            Dim motLop = chb_MotLopThep.IsChecked.GetValueOrDefault()
            ' With one steel layer the FA3 inputs are disabled but keep their values, and
            ' SaveToData still writes them.
            lbl_FA3.IsEnabled = Not motLop
            pnl_FA3.IsEnabled = Not motLop
        End If
        If Not _isLoading Then DrawPreview()
    End Sub

    Private Sub OnParamChanged(sender As Object, e As TextChangedEventArgs)
        If _isLoading Then Return
        DrawPreview()
    End Sub

    Private Sub OnParamChangedCob(sender As Object, e As SelectionChangedEventArgs)
        If _isLoading Then Return
        DrawPreview()
    End Sub

    ''' <summary>
    ''' Has no _isLoading check because the preview scales to the canvas's actual size. Before
    ''' layout that size is under 30, so DrawPreview returns early.
    ''' </summary>
    Private Sub cnvPreview_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        DrawPreview()
    End Sub

    ''' <summary>
    ''' Index 1 shows the outer lid-haunch panel and hides the TAI_DAY panel; index 0 does the
    ''' reverse. The hidden option's checkbox is cleared so it neither feeds the preview nor saves
    ''' as true.
    ''' </summary>
    Private Sub UpdateVatVisibility()
        Dim isVachGiua = (cob_LOAI_VACH.SelectedIndex = 1)
        pnl_V_NAP_NGOAI.Visibility = If(isVachGiua, Visibility.Visible, Visibility.Collapsed)
        pnl_TAI_DAY.Visibility = If(Not isVachGiua, Visibility.Visible, Visibility.Collapsed)
        If isVachGiua Then
            chb_TAI_DAY.IsChecked = False
        Else
            chb_V_NAP_NGOAI.IsChecked = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the canvas from the current control text rather than from _data, so the preview
    ''' shows unsaved edits. It fills 1-based point arrays (nyc across, nzc down from the top band),
    ''' joins the points as an outline, then overlays haunch segments. Any exception ends the
    ''' drawing silently and leaves the lines already added.
    ''' </summary>
    Private Sub DrawPreview()
        Try
            cnvPreview.Children.Clear()
            Dim cw = cnvPreview.ActualWidth
            Dim ch = cnvPreview.ActualHeight
            ' The canvas is too small to draw on, for example before its first layout.
            If cw < 30 OrElse ch < 30 Then Return

            Dim B_THANH_V = Val(txt_B_THANH_V.Text)
            Dim CDD_V = Val(txt_CDD_V.Text)
            Dim H_NAP_V = Val(txt_H_NAP_V.Text)
            Dim H_DAY_V = Val(txt_H_DAY_V.Text)
            ' A haunch or TAI_DAY size counts only when its checkbox is on. Otherwise it is 0,
            ' which puts its points on the neighbouring corners and makes its segment zero-length.
            Dim V_NAP_TRONG = If(chb_V_NAP_TRONG.IsChecked.GetValueOrDefault(), Val(txt_V_NAP_TRONG.Text), 0)
            Dim V_NAP_NGOAI = If(chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault(), Val(txt_V_NAP_NGOAI.Text), 0)
            Dim V_DAY_TRONG = If(chb_V_DAY_TRONG.IsChecked.GetValueOrDefault(), Val(txt_V_DAY_TRONG.Text), 0)
            Dim V_DAY_NGOAI = If(chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault(), Val(txt_V_DAY_NGOAI.Text), 0)
            Dim TAI_DAY = If(chb_TAI_DAY.IsChecked.GetValueOrDefault(), Val(txt_TAI_DAY.Text), 0)

            Dim hasNap = chb_H_NAP_V.IsChecked.GetValueOrDefault()

            If B_THANH_V <= 0 OrElse CDD_V <= 0 Then Return

            Dim isVachGiua = (cob_LOAI_VACH.SelectedIndex = 1)
            ' The preview uses a fixed 700 for CDN_V instead of txt_CDN_V, so the drawn side
            ' widths do not follow that box.
            Dim CDN_V As Double = 700
            Dim padX As Double = 30

            Dim orangeBrush As New SolidColorBrush(Color.FromRgb(230, 140, 40))
            Dim blueBrush As New SolidColorBrush(Color.FromRgb(150, 170, 190))

            ' Index 0 is unused. The "Vách giữa" layout uses points 1 to 16 and the other layout
            ' uses 1 to 13.
            Dim nyc(16) As Double, nzc(16) As Double
            Dim totalH As Double = 0

            ' Here the outline runs from y = 0 to y = 2*CDN_V + B_THANH_V, with the wall faces at
            ' CDN_V and CDN_V + B_THANH_V. Vertically the bands are H_NAP_V, then CDD_V, then
            ' H_DAY_V. The points go clockwise on screen from the top-left corner.
            If isVachGiua Then
                nyc(1) = 0 : nzc(1) = 0 ' 1. Đáy dưới Trái
                nyc(2) = 2 * CDN_V + B_THANH_V : nzc(2) = 0 ' 2. Đáy dưới Phải
                ' Nếu không nắp, thu hết thép về đỉnh đáy dày đáy mỏng
                nyc(3) = nyc(2) : nzc(3) = H_NAP_V ' 3. Đỉnh đáy dày Phải
                nyc(4) = CDN_V + B_THANH_V + V_NAP_TRONG : nzc(4) = H_NAP_V ' 4. Vát nắp trong Phải
                nyc(5) = CDN_V + B_THANH_V : nzc(5) = H_NAP_V + V_NAP_TRONG ' 5. Đỉnh đáy mỏng Phải
                nyc(6) = CDN_V + B_THANH_V : nzc(6) = H_NAP_V + CDD_V - V_DAY_TRONG ' 6. Vát đáy trong Phải
                nyc(7) = CDN_V + B_THANH_V + V_DAY_TRONG : nzc(7) = H_NAP_V + CDD_V ' 7. Đáy mỏng Phải
                nyc(8) = nyc(2) : nzc(8) = H_NAP_V + CDD_V ' 8. Đáy dày Phải
                nyc(9) = nyc(2) : nzc(9) = H_NAP_V + CDD_V + H_DAY_V ' 9. Đáy trên Phải (10. nhảy qua bên trái)
                nyc(10) = 0 : nzc(10) = nzc(9) ' 10. Đáy trên Trái
                nyc(11) = 0 : nzc(11) = H_NAP_V + CDD_V ' 11. Đỉnh đáy dày Trái
                nyc(12) = CDN_V - V_DAY_NGOAI : nzc(12) = H_NAP_V + CDD_V ' 12. Vát đáy ngoài Trái
                nyc(13) = CDN_V : nzc(13) = H_NAP_V + CDD_V - V_DAY_NGOAI ' 13. Đáy mỏng Trái
                nyc(14) = CDN_V : nzc(14) = H_NAP_V + V_NAP_NGOAI ' 14. Đỉnh đáy mỏng Trái
                nyc(15) = CDN_V - V_NAP_NGOAI : nzc(15) = H_NAP_V ' 15. Vát nắp ngoài Trái
                nyc(16) = 0 : nzc(16) = H_NAP_V ' 16. Đỉnh đáy dày Trái

                totalH = H_NAP_V + CDD_V + H_DAY_V

                ' Without a lid the top band disappears. Points 3-5 move to z = 0 at the right
                ' wall face and 14-16 to z = 0 at the left face, and 1 and 2 move onto the faces.
                ' The top edge then spans only the wall thickness, and segments 2-3, 3-4, 4-5 and
                ' 16-1 become zero-length.
                If Not hasNap Then
                    ' Không nắp: thu không khoảng toàn bộ thép
                    nzc(3) = nzc(2) ' 3
                    nzc(4) = nzc(2) ' 4
                    nzc(5) = nzc(2) ' 5

                    nzc(14) = nzc(1) ' 14
                    nzc(15) = nzc(1) ' 15
                    nzc(16) = nzc(1) ' 16

                    nyc(2) = nyc(5)  ' 2
                    nyc(3) = nyc(5)  ' 3
                    nyc(4) = nyc(5)  ' 4

                    nyc(1) = nyc(14) ' 1
                    nyc(16) = nyc(14) ' 16
                    nyc(15) = nyc(14) ' 15
                End If
            Else
                ' The outline starts at the bottom-left corner, where z = totalH, and its wall
                ' faces sit at TAI_DAY and TAI_DAY + B_THANH_V. The bottom band reaches TAI_DAY to
                ' the left of the wall, and the top band reaches CDN_V to the right of it.
                Dim xTrai = TAI_DAY
                nyc(1) = 0 : nzc(1) = H_NAP_V + CDD_V + H_DAY_V ' 1. Đáy dưới trái
                nyc(2) = xTrai + B_THANH_V + CDN_V : nzc(2) = nzc(1) ' 2. Đáy dưới phải
                nyc(3) = nyc(2) : nzc(3) = H_NAP_V + CDD_V ' 3. Đỉnh đáy dày phải
                nyc(4) = xTrai + B_THANH_V + V_DAY_TRONG : nzc(4) = H_NAP_V + CDD_V ' 4. Vát đáy trong phải
                nyc(5) = xTrai + B_THANH_V : nzc(5) = H_NAP_V + CDD_V - V_DAY_TRONG ' 5. Đáy mỏng phải
                nyc(6) = xTrai + B_THANH_V : nzc(6) = H_NAP_V + V_NAP_TRONG ' 6. Đỉnh đáy mỏng phải
                nyc(7) = xTrai + B_THANH_V + V_NAP_TRONG : nzc(7) = H_NAP_V ' 7. Vát nắp trong phải
                nyc(8) = xTrai + B_THANH_V + CDN_V : nzc(8) = H_NAP_V ' 8. Đỉnh đáy dày phải
                nyc(9) = nyc(8) : nzc(9) = 0 ' 9. Đỉnh tường phải (10. Đỉnh tường trái)
                nyc(10) = xTrai : nzc(10) = 0 ' 10. Đỉnh tường trái
                nyc(11) = xTrai : nzc(11) = H_NAP_V + CDD_V - V_DAY_NGOAI ' 11. Đáy mỏng trái
                nyc(12) = xTrai - V_DAY_NGOAI : nzc(12) = H_NAP_V + CDD_V ' 12. Vát đáy ngoài trái
                nyc(13) = 0 : nzc(13) = H_NAP_V + CDD_V ' 13. Đỉnh đáy dày trái

                totalH = H_NAP_V + CDD_V + H_DAY_V

                ' Without a lid, points 6-9 collapse to z = 0 at the wall's right face. The top
                ' edge 9-10 then spans just the wall thickness, and 6-7, 7-8 and 8-9 become
                ' zero-length.
                If Not hasNap Then
                    ' Không nắp: thu không khoảng toàn bộ thép
                    nzc(6) = nzc(9) ' 6
                    nzc(7) = nzc(9) ' 7
                    nzc(8) = nzc(9) ' 8

                    nyc(7) = nyc(6)  ' 7
                    nyc(8) = nyc(6)  ' 8
                    nyc(9) = nyc(6)  ' 9
                End If
            End If

            If totalH <= 0 OrElse B_THANH_V <= 0 Then Return

            ' x and y are scaled separately, so the preview stretches to fill the canvas instead
            ' of keeping true proportions. Example: a 400 x 300 canvas with B_THANH_V = 300 and
            ' totalH = 3500 gives scaleX = 370 / 1730 ≈ 0.214 and scaleY = 270 / 3530 ≈ 0.076.
            Dim scaleX = (cw - padX) / (2 * CDN_V + B_THANH_V + padX)
            Dim scaleY = (ch - padX) / (totalH + padX)
            ' padX is added to both coordinates before scaling, leaving a margin at the top and
            ' left. With the scales above, point (0, 0) maps to about (6.4, 2.3).
            Dim ToPoint = Function(yc As Double, zc As Double) New Point((padX + yc) * scaleX, (padX + zc) * scaleY)

            ' 1. Vẽ đường kích thước (COTNEN)
            ' 2. Vẽ Biên Dạng (VEBD)
            If isVachGiua Then
                ' The vertical end edges are drawn thin in blue and the rest of the outline thick
                ' in orange. Segments are named by point pairs, so renumbering points means
                ' updating these calls too.
                AddLine(ToPoint(nyc(2), nzc(2)), ToPoint(nyc(3), nzc(3)), blueBrush, 1.5)
                AddLine(ToPoint(nyc(8), nzc(8)), ToPoint(nyc(9), nzc(9)), blueBrush, 1.5)
                AddLine(ToPoint(nyc(10), nzc(10)), ToPoint(nyc(11), nzc(11)), blueBrush, 1.5)
                AddLine(ToPoint(nyc(16), nzc(16)), ToPoint(nyc(1), nzc(1)), blueBrush, 1.5)
                AddLine(ToPoint(nyc(1), nzc(1)), ToPoint(nyc(2), nzc(2)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(3), nzc(3)), ToPoint(nyc(4), nzc(4)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(4), nzc(4)), ToPoint(nyc(5), nzc(5)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(5), nzc(5)), ToPoint(nyc(6), nzc(6)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(6), nzc(6)), ToPoint(nyc(7), nzc(7)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(7), nzc(7)), ToPoint(nyc(8), nzc(8)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(9), nzc(9)), ToPoint(nyc(10), nzc(10)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(11), nzc(11)), ToPoint(nyc(12), nzc(12)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(12), nzc(12)), ToPoint(nyc(13), nzc(13)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(13), nzc(13)), ToPoint(nyc(14), nzc(14)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(14), nzc(14)), ToPoint(nyc(15), nzc(15)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(15), nzc(15)), ToPoint(nyc(16), nzc(16)), orangeBrush, 2.5)
            Else
                AddLine(ToPoint(nyc(2), nzc(2)), ToPoint(nyc(3), nzc(3)), blueBrush, 1.5)
                AddLine(ToPoint(nyc(8), nzc(8)), ToPoint(nyc(9), nzc(9)), blueBrush, 1.5)
                AddLine(ToPoint(nyc(1), nzc(1)), ToPoint(nyc(2), nzc(2)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(3), nzc(3)), ToPoint(nyc(4), nzc(4)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(4), nzc(4)), ToPoint(nyc(5), nzc(5)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(5), nzc(5)), ToPoint(nyc(6), nzc(6)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(6), nzc(6)), ToPoint(nyc(7), nzc(7)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(7), nzc(7)), ToPoint(nyc(8), nzc(8)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(9), nzc(9)), ToPoint(nyc(10), nzc(10)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(10), nzc(10)), ToPoint(nyc(11), nzc(11)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(11), nzc(11)), ToPoint(nyc(12), nzc(12)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(12), nzc(12)), ToPoint(nyc(13), nzc(13)), orangeBrush, 2.5)
                AddLine(ToPoint(nyc(13), nzc(13)), ToPoint(nyc(1), nzc(1)), orangeBrush, 2.5)
            End If

            ' =================================================================
            ' LỚP THÉP VÁT GÓC
            ' =================================================================
            If chb_THEP_VAT_GOC.IsChecked.GetValueOrDefault() Then
                ' Haunch steel is overlaid in green on the same point pairs as the haunch edges,
                ' only where the haunch is checked and has a positive size. The lid haunches also
                ' need the lid, because without it their points collapse.
                Dim thepBrush As New SolidColorBrush(Color.FromRgb(80, 220, 160))

                If isVachGiua Then
                    ' Viền nắp trong
                    If hasNap AndAlso chb_V_NAP_TRONG.IsChecked.GetValueOrDefault() AndAlso V_NAP_TRONG > 0 Then
                        AddLine(ToPoint(nyc(4), nzc(4)), ToPoint(nyc(5), nzc(5)), thepBrush, 3)
                    End If
                    ' Viền đáy trong
                    If chb_V_DAY_TRONG.IsChecked.GetValueOrDefault() AndAlso V_DAY_TRONG > 0 Then
                        AddLine(ToPoint(nyc(6), nzc(6)), ToPoint(nyc(7), nzc(7)), thepBrush, 3)
                    End If
                    ' Viền nắp ngoài
                    If hasNap AndAlso chb_V_NAP_NGOAI.IsChecked.GetValueOrDefault() AndAlso V_NAP_NGOAI > 0 Then
                        AddLine(ToPoint(nyc(14), nzc(14)), ToPoint(nyc(15), nzc(15)), thepBrush, 3)
                    End If
                    ' Viền đáy ngoài
                    If chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault() AndAlso V_DAY_NGOAI > 0 Then
                        AddLine(ToPoint(nyc(12), nzc(12)), ToPoint(nyc(13), nzc(13)), thepBrush, 3)
                    End If
                Else
                    ' Vách biên: không có viền nắp ngoài; viền đáy trong
                    If chb_V_DAY_TRONG.IsChecked.GetValueOrDefault() AndAlso V_DAY_TRONG > 0 Then
                        ' The pairing here is the reverse of the middle-wall layout: 4-5 carries
                        ' V_DAY_TRONG and 6-7 carries V_NAP_TRONG.
                        AddLine(ToPoint(nyc(4), nzc(4)), ToPoint(nyc(5), nzc(5)), thepBrush, 3)
                    End If
                    ' Viền nắp trong
                    If hasNap AndAlso chb_V_NAP_TRONG.IsChecked.GetValueOrDefault() AndAlso V_NAP_TRONG > 0 Then
                        AddLine(ToPoint(nyc(6), nzc(6)), ToPoint(nyc(7), nzc(7)), thepBrush, 3)
                    End If
                    ' Viền đáy ngoài
                    If chv_V_DAY_NGOAI.IsChecked.GetValueOrDefault() AndAlso V_DAY_NGOAI > 0 AndAlso TAI_DAY > V_DAY_NGOAI Then
                        ' Drawn only when TAI_DAY exceeds V_DAY_NGOAI, which keeps point 12 at a
                        ' positive y to the left of the wall face.
                        AddLine(ToPoint(nyc(11), nzc(11)), ToPoint(nyc(12), nzc(12)), thepBrush, 3)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each segment becomes its own Line on cnvPreview. DrawPreview clears the canvas first, so
    ''' lines do not pile up between redraws.
    ''' </summary>
    Private Sub AddLine(p1 As Point, p2 As Point, brush As SolidColorBrush, thickness As Double)
        Dim shapeLine = New Line With {.X1 = p1.X, .Y1 = p1.Y, .X2 = p2.X, .Y2 = p2.Y}
        shapeLine.Stroke = brush
        shapeLine.StrokeThickness = thickness
        cnvPreview.Children.Add(shapeLine)
    End Sub

    ''' <summary>
    ''' If SaveToData throws, the error is shown and the dialog stays open. Otherwise setting
    ''' DialogResult closes the dialog with a true result.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs)
        Try
            SaveToData()
            _saved = True
            DialogResult = True
        Catch ex As Exception
            MessageBox.Show("Lỗi khi lưu: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves first so the drawing routine receives the current form values, and marks the design
    ''' saved so a later Close does not prompt. The window stays open afterwards.
    ''' </summary>
    Private Sub btnDraw_Click(sender As Object, e As RoutedEventArgs)
        SaveToData()
        _saved = True
        ' The window steps aside while the drawing routine picks its point and comes back after
        ' it, still modal, so the caller's ShowDialog waits for Save or Close.
        Using ui = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.StartUserInteraction(Me)
            WallDrawModule_Be3D.VeVachBe_3D(_data, _grid.NorlazoVeThep, _grid.TyLeBanVe)
        End Using
    End Sub

    ''' <summary>
    ''' Closing here leaves DialogResult unset, so the caller's ShowDialog returns False even if
    ''' Draw has already written the data.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs)
        If Not _saved Then
            Dim r = MessageBox.Show("Chưa lưu thiết kế. Đóng?", "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question)
            If r <> MessageBoxResult.Yes Then Return
        End If
        Me.Close()
    End Sub

End Class
