' Shows a modal renewal reminder from a title, body text, button caption, level and day count. The
' action button closes it and, when a username is set, opens FrmGiaHanWPF modally; the other
' button only closes it.
Imports System.Windows
Imports System.Windows.Media

Public Class FrmThongNorlazoGiaHan
    Private _capDo As Integer = 1
    Private _songay As Integer = 0

    Public Sub New(tieuDe As String, noiDung As String, ctaText As String, capDo As Integer, songay As Integer)
        InitializeComponent()
        _capDo = capDo
        _songay = songay

        lblTieuDe.Content = tieuDe
        lblNoiDung.Text = noiDung
        btnCTA.Content = ctaText
        lblSoNgay.Content = songay.ToString()

        ' The level chooses the icon and the colour of the day count, and level 4 also shows
        ' pnlUuDai. Any other value keeps the XAML defaults.
        Select Case capDo
            Case 1 : lblIcon.Content = "💡" : lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(96, 165, 250))
            Case 2 : lblIcon.Content = "⚠" : lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(245, 158, 11))
            Case 3 : lblIcon.Content = "🔴" : lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(249, 115, 22))
            Case 4 : lblIcon.Content = "🚨" : lblSoNgay.Foreground = New SolidColorBrush(Color.FromRgb(239, 68, 68)) : pnlUuDai.Visibility = Visibility.Visible
        End Select

        Me.Title = "sxCAD - Thông báo gia hạn"
    End Sub

    Private Sub BtnCTA_Click(sender As Object, e As RoutedEventArgs)
        ' The reminder closes before the renewal form opens. Any exception from creating or
        ' showing that form is ignored.
        Me.Close()
        Try
            If Not String.IsNullOrEmpty(Constants.username) Then
                Dim frmGiaHan As New FrmGiaHanWPF(Constants.username, Constants.APP_NAME)
                frmGiaHan.ShowDialog()
            End If
        Catch
        End Try
    End Sub

    Private Sub BtnDeSau_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
