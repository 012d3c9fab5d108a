' A WPF dialog that turns radio-button choices into image-capture settings: a background string, a
' scale factor of 1, 2 or 4, and a format of "png" or "jpeg". On OK the choices go into the public
' properties, and a transparent JPEG is switched to a white background, before the dialog closes.
Imports System.Windows

Namespace KHUNG_BTCT_3D

    Public Class CaptureImageDialog
        Inherits Window

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Property SelectedBackground As String = "original"
        Public Property SelectedScale As Integer = 2
        Public Property SelectedFormat As String = "png"

        Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
            ' Background
            If rdo_BgDark.IsChecked Then SelectedBackground = "original"
            ' A later checked option overwrites an earlier one. If no background radio is checked,
            ' the earlier value stays, which is "original" at first.
            If rdo_BgWhite.IsChecked Then SelectedBackground = "#ffffff"
            If rdo_BgGray.IsChecked Then SelectedBackground = "#f0f0f0"
            If rdo_BgTransparent.IsChecked Then SelectedBackground = "transparent"

            ' Scale
            If rdo_Scale1.IsChecked Then SelectedScale = 1
            ' If no scale radio is checked, the scale stays at 2.
            If rdo_Scale2.IsChecked Then SelectedScale = 2
            If rdo_Scale4.IsChecked Then SelectedScale = 4

            ' Format
            SelectedFormat = If(rdo_JPEG.IsChecked, "jpeg", "png")
            ' jpeg không hỗ trợ transparent → tự chuyển sang trắng
            If SelectedFormat = "jpeg" AndAlso SelectedBackground = "transparent" Then
                SelectedBackground = "#ffffff"
            End If
            ' Setting DialogResult closes the window and makes ShowDialog return True.
            DialogResult = True
        End Sub

        Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
            DialogResult = False
        End Sub

    End Class

End Namespace
