Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class FrmThongNorlazoGiaHan
    Private _capDo As Integer = 1
    Private _songay As Integer = 0

    Public Sub New(ByVal tieuDe As String, ByVal noiDung As String,
                   ByVal ctaText As String, ByVal capDo As Integer, ByVal songay As Integer)
        InitializeComponent()
        _capDo = capDo
        _songay = songay

        ' Gán nội dung từ logic bên ngoài
        lblTieuDe.Content = tieuDe
        lblNoiDung.Text = noiDung
        btnCTA.Content = ctaText
        lblSoNgay.Content = songay.ToString()

        ' Đổi icon và màu theo cấp độ
        Select Case capDo
            ' A level outside 1–4 leaves the icon empty, keeps the number colour set in XAML
            ' and keeps the offer banner hidden.
            Case 1 ' < 60 ngày - Xanh dương
                lblIcon.Content = "💡"
                lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(96, 165, 250)) ' #60A5FA
            Case 2 ' < 30 ngày - Vàng
                lblIcon.Content = "⚠"
                lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(245, 158, 11)) ' #F59E0B
            Case 3 ' < 15 ngày - Cam
                lblIcon.Content = "🔴"
                lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(249, 115, 22)) ' #F97316
            Case 4 ' < 7 ngày - Đỏ khẩn cấp
                lblIcon.Content = "🚨"
                lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(239, 68, 68)) ' #EF4444
                pnlUuDai.Visibility = Visibility.Visible ' Hiện dải ưu đãi
        End Select

        ' Tiêu đề cửa sổ
        Me.Title = "sxCAD - Thông báo gia hạn"
    End Sub

    Private Sub BtnCTA_Click(sender As Object, e As RoutedEventArgs)
        ' The notice closes first, but the caller's ShowDialog only returns once this handler
        ' ends, which is after the renewal window closes.
        Me.Close()
        ' Mở FrmGiaHanWPF
        Try
            ' Without a username the click only closes the notice. Errors while opening the
            ' renewal window are ignored.
            If Not String.IsNullOrEmpty(Constants.username) Then
                Dim frmGiaHan As New FrmGiaHanWPF(Constants.username, Constants.APP_NAME)
                frmGiaHan.ShowDialog()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BtnDeSau_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub
End Class
