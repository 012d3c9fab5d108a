' WPF panel that shows one floor's name, its height scaled by 0.001, and its column and beam
' counts. All values are set once in the constructor. Clicking toggles the main grid's background
' between two system brushes.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Namespace Mat_Bang_Dam
Public Class SanEtabsWPF
    Inherits UserControl
    Sub New(fl As FloorSumary)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        FloorSummary = fl
        tbTenSan.Text = fl.Name
        tbChieuCao.Text = (fl.Height * 0.001).ToString("0.00#")
        tbSLCot.Text = fl.Columns.Count.ToString
        tbSLDam.Text = fl.Beams.Count.ToString
    End Sub


    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs)

    End Sub

    Friend Property FloorSummary As FloorSumary

    Private Sub lbFloorInfor_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
    End Sub


    Private Sub Static_MouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        ' The brushes are compared by their ToString text. An unset background counts as not
        ' highlighted.
        grMain.Background = If(grMain.Background IsNot Nothing AndAlso grMain.Background.ToString = SystemColors.ActiveCaptionBrush.ToString,
                               SystemColors.ControlBrush, SystemColors.ActiveCaptionBrush)
    End Sub


End Class
End Namespace
