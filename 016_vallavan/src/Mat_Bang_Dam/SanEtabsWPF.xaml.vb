' Code-behind for a WPF control that shows one floor's name, height, column count and beam count,
' where a click toggles a highlight background.
Imports System.Windows
Imports System.Windows.Controls

Namespace Mat_Bang_Dam
Public Class SanEtabsWPF
    Sub New(fl As FloorSumary)
        InitializeComponent()
        Me.FLS = fl
        tbTenSan.Text = fl.Name
        ' Height is divided by 1000 and formatted as "0.00#", so 3300 shows as 3.30 and 3125 as
        ' 3.125.
        tbChieuCao.Text = (fl.Height * 0.001).ToString("0.00#")
        tbSLCot.Text = fl.Columns.Count.ToString
        tbSLDam.Text = fl.Beams.Count.ToString
    End Sub
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub
    Friend Property FLS As FloorSumary

    Private Sub lbFloorInfor_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
    End Sub

    Private Sub Static_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        ' Brushes are compared through ToString, and a null background counts as not highlighted.
        grMain.Background = If(grMain.Background IsNot Nothing AndAlso grMain.Background.ToString = SystemColors.ActiveCaptionBrush.ToString,
                               SystemColors.ControlBrush,
                               SystemColors.ActiveCaptionBrush)
    End Sub
End Class
End Namespace
