' Hosts a dialog for adding or editing a door entry. The caller may open it in edit mode, preload
' fields with NapGiaTri, show it, and then read the public properties. The type combo lists
' DoorTypeStore.Items, and picking a type rewrites the name to that type's symbol. A group of
' radio buttons stands for a leaf code: NapKyHieuCanh parses the code into the buttons and
' GomKetQua builds it back. OK validates the collected values, and the delete button sets XoaCua
' instead.
Imports System.Windows
Imports System.Windows.Controls
Imports vallavan.Shop_Tuong

Public Class CuaDialog
    Public Property TenCua As String = ""
    Public Property LoaiCua As String = "D"
    Public Property CaoBau As Double = 0
    Public Property CaoCua As Double = 2200
    Public Property RongCua As Double = 0
    Public Property XoaCua As Boolean = False
    Public Property KyHieuCanh As String = ""

    ''' <summary>
    ''' Set only in the constructor. In edit mode the width box is enabled, the delete button is
    ''' visible, and OK also requires a width greater than 0.
    ''' </summary>
    Private ReadOnly _cheDoSua As Boolean = False
    ''' <summary>
    ''' True while NapGiaTri fills the controls, so cboLoai_SelectionChanged leaves the supplied
    ''' name alone when ChonLoai changes the selection.
    ''' </summary>
    Private _dangNap As Boolean = False

    Public Sub New(Optional cheDoSua As Boolean = False)
        InitializeComponent()
        _cheDoSua = cheDoSua

        cboLoai.ItemsSource = DoorTypeStore.Items
        cboLoai.DisplayMemberPath = NameOf(DoorType.Name)
        If DoorTypeStore.Items.Count > 0 Then cboLoai.SelectedIndex = 0

        If cheDoSua Then
            Title = "Sửa cửa / lỗ mở"
            txtRong.IsEnabled = True
            btnXoa.Visibility = Visibility.Visible
        End If
    End Sub

    Public Sub NapGiaTri(ten As String, loai As String, bau As Double,
                         cao As Double, rong As Double,
                         Optional kyHieuCanh As String = "")
        ' The Finally resets the flag even if filling a control throws.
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
        ' Runs after loading so the panels match the radio buttons that were just set.
        CapNhatHienThiKyHieu()
    End Sub

    Private Sub NapKyHieuCanh(kh As String)
        ' Null becomes empty, then the code is trimmed and uppercased. For example, "d2r" checks
        ' rbCuaDi, rb2Canh, rbCanhTrai (no P) and rbMoRa.
        kh = (If(kh, "")).Trim().ToUpperInvariant()
        If kh = "CS" Then
            rbCuaSo.IsChecked = True
            Return
        End If
        ' An empty code, a bare "D", or anything else not matched here checks rbOThung.
        If kh.StartsWith("D") AndAlso kh.Length >= 2 Then
            rbCuaDi.IsChecked = True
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

    Private Sub CapNhatHienThiKyHieu()
        ' Checked events can fire during InitializeComponent, before these panels exist.
        If pnlCuaDi Is Nothing OrElse pnlDoCua Is Nothing OrElse pnlHuong Is Nothing Then Return
        Dim isDoor = rbCuaDi.IsChecked.GetValueOrDefault()
        pnlCuaDi.Visibility = If(isDoor, Visibility.Visible, Visibility.Collapsed)
        pnlHuong.Visibility = pnlCuaDi.Visibility
        ' The side panel applies only to one-leaf doors, just as GomKetQua adds P or T only when
        ' the count is 1.
        pnlDoCua.Visibility = If(isDoor AndAlso rb1Canh.IsChecked.GetValueOrDefault(),
                                 Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub rbKyHieu_Checked(sender As Object, e As RoutedEventArgs)
        CapNhatHienThiKyHieu()
    End Sub

    Private Sub ChonLoai(symbol As String)
        ' If no symbol matches, the current selection is kept.
        For i = 0 To DoorTypeStore.Items.Count - 1
            If String.Equals(DoorTypeStore.Items(i).Symbol, symbol, StringComparison.OrdinalIgnoreCase) Then
                cboLoai.SelectedIndex = i : Exit For
            End If
        Next
    End Sub

    Private Sub cboLoai_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If _dangNap Then Return
        Dim dt As DoorType = TryCast(cboLoai.SelectedItem, DoorType)
        If dt Is Nothing OrElse txtTen Is Nothing Then Return
        Dim current = txtTen.Text.Trim()
        Dim suffix = ""
        ' Only an all-digit tail after an inner dash is kept. "D-12" becomes "S-12" when S is
        ' picked, while "D-1a" becomes just "S".
        Dim dash = current.LastIndexOf("-"c)
        If dash > 0 AndAlso dash < current.Length - 1 Then
            Dim tail = current.Substring(dash + 1)
            Dim isNum = tail.Length > 0
            For Each ch In tail
                If Not Char.IsDigit(ch) Then isNum = False : Exit For
            Next
            If isNum Then suffix = "-" & tail
        End If
        txtTen.Text = dt.Symbol & suffix
    End Sub

    Private Sub GomKetQua()
        TenCua = txtTen.Text.Trim()
        Dim dt As DoorType = TryCast(cboLoai.SelectedItem, DoorType)
        LoaiCua = If(dt IsNot Nothing, dt.Symbol, "D")
        ' Val returns 0 for text with no leading number, and Max turns negative sill heights into
        ' 0.
        CaoBau = Math.Max(0, Val(txtBau.Text))
        CaoCua = Val(txtCao.Text)
        RongCua = Val(txtRong.Text)

        If rbCuaSo.IsChecked.GetValueOrDefault() Then
            KyHieuCanh = "CS"
        ElseIf rbCuaDi.IsChecked.GetValueOrDefault() Then
            ' For example, one leaf with rbCanhPhai and rbMoRa gives "D1PR", and two leaves
            ' without rbMoRa gives "D2V".
            Dim n = If(rb2Canh.IsChecked.GetValueOrDefault(), "2",
                   If(rb4Canh.IsChecked.GetValueOrDefault(), "4", "1"))
            Dim pt = If(n = "1",
                        If(rbCanhPhai.IsChecked.GetValueOrDefault(), "P", "T"),
                        "")
            Dim rv = If(rbMoRa.IsChecked.GetValueOrDefault(), "R", "V")
            KyHieuCanh = "D" & n & pt & rv
        Else
            KyHieuCanh = ""
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        GomKetQua()
        ' The properties are already overwritten when validation fails, and the dialog stays open
        ' because DialogResult is not set.
        If CaoCua <= 0 Then
            MsgBox("Chiều cao cửa phải lớn hơn 0.", MsgBoxStyle.Exclamation) : Return
        End If
        If _cheDoSua AndAlso RongCua <= 0 Then
            MsgBox("Bề rộng lỗ phải lớn hơn 0.", MsgBoxStyle.Exclamation) : Return
        End If
        XoaCua = False
        DialogResult = True
    End Sub

    Private Sub btnXoa_Click(sender As Object, e As RoutedEventArgs)
        If MsgBox("Xóa cửa này khỏi tường?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' Delete does not call GomKetQua, so the other properties are not refreshed from the
            ' controls.
            XoaCua = True : DialogResult = True
        End If
    End Sub

    Private Sub btnHuy_Click(sender As Object, e As RoutedEventArgs)
        DialogResult = False
    End Sub
End Class
