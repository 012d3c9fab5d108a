Imports System.Windows

Partial Public Class FrmThongNorlazo

    ' ─────────────────────────────────────────────────────────────────────────────
    ' CONSTRUCTOR
    ' tieuDe       : tiêu đề form, VD: "Thông báo"
    ' dong1        : dòng 1 (đen), VD: "File chấm quét đã cũ phiên bản."
    ' dong2        : dòng 2 (đỏ), VD: "Bạn có muốn cập nhật không?" (có thể để "")
    ' textBtnChinh : text nút chính (xanh), VD: "Cập nhật", "Tạo Project"
    ' textBtnPhu   : text nút phụ (xám), VD: "Để sau", "Không" (mặc định "Để sau")
    ' ─────────────────────────────────────────────────────────────────────────────
    Sub New(tieuDe As String, dong1 As String, dong2 As String,
            textBtnChinh As String, Optional textBtnPhu As String = "Để sau")

        InitializeComponent()

        lblTieuDe.Content = tieuDe
        lblDong1.Text = dong1
        lblDong2.Text = dong2
        btnChinh.Content = textBtnChinh
        btnPhu.Content = textBtnPhu

        If String.IsNullOrEmpty(dong2) Then
            lblDong2.Visibility = Visibility.Collapsed
        End If

    End Sub

    ' Đổi màu dòng 1 — gọi từ form con nếu cần
    Public Sub SetMauDong1(brush As Media.SolidColorBrush)
        lblDong1.Foreground = brush
    End Sub

    ' Đổi màu dòng 2 — gọi từ form con nếu cần
    Public Sub SetMauDong2(brush As Media.SolidColorBrush)
        lblDong2.Foreground = brush
    End Sub

    ' Đổi màu nút chính — gọi từ form con nếu cần
    Public Sub SetMauBtnChinh(brush As Media.SolidColorBrush)
        btnChinh.Foreground = brush
    End Sub

    ' Ẩn nút phụ — gọi từ form con nếu cần
    Public Sub AnBtnPhu()
        btnPhu.Visibility = Visibility.Collapsed
    End Sub

    Private Sub BtnChinh_Click(sender As Object, e As RoutedEventArgs)
        ' DialogResult is set first so ShowDialog returns True. It can only be set on a window
        ' opened with ShowDialog.
        Me.DialogResult = True
        ' The callback runs while the window is still open. Closing with the title bar runs
        ' neither callback.
        OnBtnChinhClick?.Invoke()
        Me.Close()
    End Sub

    Private Sub BtnPhu_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        OnBtnPhuClick?.Invoke()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Both callbacks are optional; an unset one is skipped.
    ''' </summary>
    Public Property OnBtnChinhClick As Action
    Public Property OnBtnPhuClick As Action

End Class
