' Code-behind for a WPF user control where the user builds a list of floor rows (KLTuong2WPF),
' each added to the Goals panel and tracked in kls. Loading the control adds one row, and the
' remove button clears every row after a Yes answer. Export first requires
' Active_main.Kiem_Tra_Ban_Quyen99 to pass, then warns about rows whose FullValue is False. It
' copies each row's name and count into its FLS object, sorts that object's items and hands every
' FLS to ExportKLTuong_Old.ExportOld.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Services
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Dam
''' <summary>
''' Interaction logic for thkltuong2wpf.xaml
''' </summary>
Partial Public Class THKLTuong2WPF
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Replaced with a fresh BeamInfor each time the control loads.
    ''' </summary>
    Public Property CurrentSteel() As BeamInfor

    Public SelectedSet As New List(Of ObjectId)
    Public kls As New List(Of KLTuong2WPF)
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

        CurrentSteel = New BeamInfor

        Dim _yesNo As List(Of String) = New List(Of String) From {"Yes", "No"}
        Me.DrawPolyline.ItemsSource = _yesNo

        ' Calls the add handler directly with Nothing arguments, which it does not use, so a
        ' loaded control always starts with one row.
        bAddFloor_Click(Nothing, Nothing)
    End Sub
    Private Sub bAddFloor_Click(sender As Object, e As RoutedEventArgs)
        Dim ik As New KLTuong2WPF
        kls.Add(ik)
        Me.Goals.Children.Add(ik)

        ' Numbers rows by the panel's child count, e.g. the third row added shows "3".
        ik.STT.Content = Me.Goals.Children.Count.ToString
    End Sub
    Private Sub bRemoveFloor_Click(sender As Object, e As RoutedEventArgs)
        ' The prompt only appears when rows exist, and only Yes clears them; No and Cancel keep
        ' them.
        If kls.Any() Then
            Dim _resuilt As MessageBoxResult =
            MessageBox.Show("Bạn có muốn xóa toàn bộ sàn thống kê hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel)
            If _resuilt = MessageBoxResult.Yes Then
                ' kls and Goals are emptied together so both stay in step.
                kls = New List(Of KLTuong2WPF)
                Me.Goals.Children.Clear()
            End If
        End If
    End Sub
    Private Sub bExportCountingCDS_Click(sender As Object, e As RoutedEventArgs)
        Dim activeMain As New Active_main
        ' When the check fails, the Active_main dialog is shown modally and export stops whatever
        ' the dialog returns.
        If Not activeMain.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(activeMain)
            Return
        End If

        Try
            Dim _All_KLTuong2 = New List(Of KLTuong2WPF)
            Dim _filterNo As New List(Of KLTuong2WPF)
            ' Rows are read from Goals.Children, not kls, so they are exported in panel order.
            For Each _i As KLTuong2WPF In Me.Goals.Children
                If _i.FullValue = False Then
                    _filterNo.Add(_i)
                End If
                _All_KLTuong2.Add(_i)
            Next
            ' True means abort, which happens only when incomplete rows exist and the user answers
            ' No or Cancel.
            Dim _resuilt As Boolean
            If _filterNo.Any Then
                _resuilt = MessageBox.Show("Thông tin thống kê chưa đầy đủ cho Mặt bằng: " & vbLf &
                                     " - Sàn: " & String.Join(vbLf & " - Sàn: ", _filterNo.Select(Function(x) x.tbTenSan.Text)) & vbLf &
                                     "Bạn có muốn tiếp tục hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) <> MessageBoxResult.Yes
            Else
                _resuilt = False
            End If
            If _resuilt Then Exit Sub

            For Each etd In _All_KLTuong2
                etd.FLS.Name = etd.tbTenSan.Text
                ' Count is at least 1, e.g. a parsed 0 or -3 becomes 1.
                etd.FLS.Count = Math.Max(1, Maths.ToInt(etd.tbSoLuongTuong.Text, 0))
                ' Puts the items in nearest-first order by 2D distance from each item's P01 to the
                ' floor's P01, changing FLS in place before export.
                etd.FLS.Items = etd.FLS.Items.OrderBy(Function(x) x.P01.Dist2d(etd.FLS.P01)).ToList
            Next
            ' Every row is exported, including incomplete ones the user chose to keep.
            ExportKLTuong_Old.ExportOld(_All_KLTuong2.Select(Function(x) x.FLS).ToList())
        Catch ex As Exception
            ' Any exception while preparing or exporting is shown in a message box instead of
            ' reaching the host.
            MessageBox.Show(ex.Message, "Chương trình Mặt bằng dầm")
        End Try

    End Sub


End Class
End Namespace
