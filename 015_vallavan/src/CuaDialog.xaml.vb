Imports System.Windows

''' <summary>
''' Hộp thoại nhập cửa / lỗ mở trên tường.
''' Chế độ thêm mới (cheDoSua=False): cho nhập tên, chiều cao cửa, cao bậu.
''' Chế độ sửa (cheDoSua=True): thêm nhập bề rộng lỗ + nút Xóa.
''' </summary>
Public Class CuaDialog
    Property TenCua As String = ""
    Property LoaiCua As String = "D"    ' Ký hiệu loại
    Property CaoBau As Double = 0
    Property CaoCua As Double = 2200
    Property RongCua As Double = 0
    Property XoaCua As Boolean = False
    Property KyHieuCanh As String = ""   ' Ký hiệu mở đầy đủ (vd "D1PR") — rỗng nếu không dùng

    Private _cheDoSua As Boolean = False
    Private _dangNap As Boolean = False

    Sub New(Optional cheDoSua As Boolean = False)
        InitializeComponent()
        _cheDoSua = cheDoSua

        ' Đưa danh sách loại vào combobox
        cboLoai.ItemsSource = Shop_Tuong.DoorTypeStore.Items
        cboLoai.DisplayMemberPath = "Name"
        If Shop_Tuong.DoorTypeStore.Items.Count > 0 Then cboLoai.SelectedIndex = 0

        If cheDoSua Then
            Me.Title = "Sửa cửa / lỗ mở"
            txtRong.IsEnabled = True
            btnXoa.Visibility = Visibility.Visible
        End If
    End Sub

    ''' <summary>Nạp giá trị có sẵn (dùng khi sửa một cửa đã đặt)</summary>
    Sub NapGiaTri(ten As String, loai As String, bau As Double, cao As Double, rong As Double, Optional kyHieuCanh As String = "")
        ' Chặn các handler thay đổi tự động ghi đè giá trị trong khi đang nạp
        _dangNap = True
        Try
            ChonLoai(loai)
            txtTen.Text = ten
            txtBau.Text = bau.ToString("0.##")
            txtCao.Text = cao.ToString("0.##")
            txtRong.Text = rong.ToString("0.##")
            NapKyHieuCanh(kyHieuCanh)
        Finally
            _dangNap = False
        End Try
        ' Setting an already checked radio raises no Checked event, so panel visibility is
        ' refreshed explicitly after loading.
        CapNhatHienThiKyHieu()
    End Sub

    ''' <summary>Tách ký hiệu mở (vd "D1PR") thành trạng thái các radio button.</summary>
    Private Sub NapKyHieuCanh(kh As String)
        ' Null is treated as empty. "CS" gives a window, "D" plus at least one more character
        ' gives a door, and anything else, including empty, gives a plain opening.
        kh = If(kh, "").Trim().ToUpperInvariant()
        If kh = "CS" Then
            rbCuaSo.IsChecked = True
        ElseIf kh.StartsWith("D") AndAlso kh.Length >= 2 Then
            rbCuaDi.IsChecked = True
            ' The second character is the leaf count, and any value other than 2 or 4 falls back
            ' to 1 leaf.
            Select Case kh(1)
                Case "2"c : rb2Canh.IsChecked = True
                Case "4"c : rb4Canh.IsChecked = True
                Case Else : rb1Canh.IsChecked = True
            End Select
            If kh.Contains("P") Then rbCanhPhai.IsChecked = True Else rbCanhTrai.IsChecked = True
            If kh.Contains("R") Then rbMoRa.IsChecked = True Else rbMoVao.IsChecked = True
        Else
            rbOThung.IsChecked = True
        End If
    End Sub

    ''' <summary>Hiển thị/ẩn nhóm hướng mở &amp; cánh cửa theo ô đang chọn.</summary>
    Private Sub CapNhatHienThiKyHieu()
        ' Checked handlers from XAML IsChecked="True" fire during InitializeComponent, before the
        ' panels declared later exist, so this guards against those early calls.
        If pnlCuaDi Is Nothing OrElse pnlDoCua Is Nothing OrElse pnlHuong Is Nothing Then Return
        Dim isCuaDi As Boolean = rbCuaDi.IsChecked = True
        pnlCuaDi.Visibility = If(isCuaDi, Visibility.Visible, Visibility.Collapsed)
        pnlHuong.Visibility = pnlCuaDi.Visibility
        pnlDoCua.Visibility = If(isCuaDi AndAlso rb1Canh.IsChecked = True, Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub rbKyHieu_Checked(sender As Object, e As RoutedEventArgs)
        CapNhatHienThiKyHieu()
    End Sub

    ''' <summary>Chọn loại trong combobox theo ký hiệu</summary>
    Private Sub ChonLoai(symbol As String)
        For i As Integer = 0 To Shop_Tuong.DoorTypeStore.Items.Count - 1
            If String.Equals(Shop_Tuong.DoorTypeStore.Items(i).Symbol, symbol, StringComparison.OrdinalIgnoreCase) Then
                cboLoai.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Đồng bộ ký hiệu loại lên tên cửa (vd "D" → "D-860")</summary>
    Private Sub cboLoai_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs)
        ' Loading sets the type, which must not rename the name that is loaded right after.
        If _dangNap Then Return
        Dim t = TryCast(cboLoai.SelectedItem, Shop_Tuong.DoorType)
        If t Is Nothing OrElse txtTen Is Nothing Then Return
        Dim nameHien = txtTen.Text.Trim()
        Dim hauTo As String = ""
        Dim k = nameHien.LastIndexOf("-"c)
        ' Only an all-digit suffix after the last dash is kept. Switching "D-860" to type "W"
        ' gives "W-860", but "D-86a" gives just "W".
        If k > 0 AndAlso k < nameHien.Length - 1 Then
            Dim phanSau = nameHien.Substring(k + 1)
            Dim laSo As Boolean = phanSau.Length > 0
            For Each ch In phanSau
                If Not Char.IsDigit(ch) Then laSo = False : Exit For
            Next
            If laSo Then hauTo = "-" & phanSau
        End If
        txtTen.Text = t.Symbol & hauTo
    End Sub

    Private Sub GomKetQua()
        TenCua    = txtTen.Text.Trim()
        Dim t = TryCast(cboLoai.SelectedItem, Shop_Tuong.DoorType)
        ' With no type selected, for example an empty list, the type falls back to "D".
        LoaiCua   = If(t IsNot Nothing, t.Symbol, "D")
        ' Val yields 0 for non-numeric text, and the sill height is never negative.
        CaoBau    = Math.Max(0, Val(txtBau.Text))
        CaoCua    = Val(txtCao.Text)
        RongCua   = Val(txtRong.Text)
        If rbCuaSo.IsChecked = True Then
            KyHieuCanh = "CS"
        ElseIf rbCuaDi.IsChecked = True Then
            Dim sl As String = If(rb2Canh.IsChecked = True, "2", If(rb4Canh.IsChecked = True, "4", "1"))
            ' Hinge side is encoded only for 1 leaf. For example, 1 leaf hinged right opening in
            ' gives "D1PV", and 2 leaves opening out gives "D2R".
            Dim nhom As String = If(sl = "1", If(rbCanhPhai.IsChecked = True, "P", "T"), "")
            Dim huong As String = If(rbMoRa.IsChecked = True, "R", "V")
            KyHieuCanh = "D" & sl & nhom & huong
        Else
            KyHieuCanh = ""
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        GomKetQua()
        ' Returning without a DialogResult keeps the dialog open for correction.
        If CaoCua <= 0 Then
            MsgBox("Chiều cao cửa phải lớn hơn 0.", MsgBoxStyle.Exclamation)
            Return
        End If
        ' Width is checked only in edit mode, because the add mode keeps it disabled at 0.
        If _cheDoSua AndAlso RongCua <= 0 Then
            MsgBox("Bề rộng lỗ phải lớn hơn 0.", MsgBoxStyle.Exclamation)
            Return
        End If
        XoaCua = False
        DialogResult = True
    End Sub

    Private Sub btnXoa_Click(sender As Object, e As RoutedEventArgs)
        If MsgBox("Xóa cửa này khỏi tường?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            XoaCua = True
            DialogResult = True
        End If
    End Sub

    Private Sub btnHuy_Click(sender As Object, e As RoutedEventArgs)
        DialogResult = False
    End Sub
End Class
