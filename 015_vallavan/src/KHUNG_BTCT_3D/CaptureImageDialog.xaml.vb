' Collects background, scale and format choices for an image capture. btnOK_Click copies the radio
' buttons into the Selected properties, and a group with no checked button keeps its default.
Imports System.Windows

Namespace KHUNG_BTCT_3D
Partial Public Class CaptureImageDialog
    Inherits Window

    ' Kết quả chọn
    Public Property SelectedBackground As String = "original"
    Public Property SelectedScale As Integer = 2
    Public Property SelectedFormat As String = "png"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        ' A null IsChecked counts as unchecked.
        If rdo_BgDark.IsChecked Then SelectedBackground = "original"
        If rdo_BgWhite.IsChecked Then SelectedBackground = "#ffffff"
        If rdo_BgGray.IsChecked Then SelectedBackground = "#f0f0f0"
        If rdo_BgTransparent.IsChecked Then SelectedBackground = "transparent"

        If rdo_Scale1.IsChecked Then SelectedScale = 1
        If rdo_Scale2.IsChecked Then SelectedScale = 2
        If rdo_Scale4.IsChecked Then SelectedScale = 4

        SelectedFormat = If(rdo_JPEG.IsChecked.GetValueOrDefault(), "jpeg", "png")

        ' JPEG không hỗ trợ nền trong suốt, ngầm chuyển thành trắng
        If SelectedFormat = "jpeg" AndAlso SelectedBackground = "transparent" Then
            ' For example, JPEG with Transparent checked ends as "#ffffff".
            SelectedBackground = "#ffffff"
        End If

        Me.DialogResult = True
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
    End Sub
End Class
End Namespace
