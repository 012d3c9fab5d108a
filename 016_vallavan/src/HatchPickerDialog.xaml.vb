Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Partial Public Class HatchPickerDialog
    Inherits System.Windows.Window

    ''' <summary> Tên mẫu được CHỌN ở ListBox. OK → giá trị; Cancel/đóng → rỗng.</summary>
    Public Property TenChon As String = ""

    ''' <param name="hienTai">Tên mẫu đã chọn từ trước (sẽ được dò tự cuộn tới); "" thì thôi.</param>
    Public Sub New(Optional hienTai As String = "")
        InitializeComponent()
        ' Items are the pattern strings themselves, so SelectedItem is the name that gets
        ' returned.
        lbMau.ItemsSource = MauHatchPreview.BoMau

        ' This is an exact match against the upper-case names, and an unknown name leaves nothing
        ' selected.
        Dim t As String = If(hienTai, "").Trim().ToUpperInvariant()
        For Each ten As String In MauHatchPreview.BoMau
            If ten = t Then
                lbMau.SelectedItem = ten
                lbMau.ScrollIntoView(ten)
                Exit For
            End If
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        Dim ten = TryCast(lbMau.SelectedItem, String)
        If ten Is Nothing Then
            MsgBox("Chọn một mẫu hatch.", MsgBoxStyle.Information)
            Return
        End If
        TenChon = ten
        ' Setting DialogResult closes the window and requires it to have been opened with
        ' ShowDialog.
        Me.DialogResult = True
    End Sub

    ' Double-click mẫu = chọn luôn.
    Private Sub lbMau_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' A double-click anywhere in the list, scrollbar included, accepts the current selection.
        If lbMau.SelectedItem IsNot Nothing Then
            TenChon = CStr(lbMau.SelectedItem)
            Me.DialogResult = True
        End If
    End Sub
End Class
