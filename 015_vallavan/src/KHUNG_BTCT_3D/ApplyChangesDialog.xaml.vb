' Lets the user choose which stories get the changes from a named source and which element kinds
' to copy. The caller reads SelectedTargetIds and the Copy flags after OK, because btnOK_Click is
' what fills them.
Imports System.Windows

Namespace KHUNG_BTCT_3D
Partial Public Class ApplyChangesDialog
    Inherits Window

    ' Kết quả
    Public Property SelectedTargetIds As New List(Of String)
    Public Property CopyColumns As Boolean = True
    Public Property CopyBeams As Boolean = True
    Public Property CopySlabs As Boolean = True

    Private _items As List(Of StoryCheckItem)

    Public Sub New(sourceName As String, stories As List(Of StoryCheckItem))
        InitializeComponent()
        lbl_Source.Text = "Áp dụng thay đổi từ: " & sourceName
        ' The caller's list is kept by reference, so ticking an item sets IsSelected on the
        ' caller's own StoryCheckItem objects.
        _items = stories
        lst_Stories.ItemsSource = _items
    End Sub

    Private Sub btnSelectAll_Click(sender As Object, e As RoutedEventArgs)
        For Each i In _items : i.IsSelected = True : Next
        ' Refresh makes the list re-read each item so the changed ticks show.
        lst_Stories.Items.Refresh()
    End Sub

    Private Sub btnDeselectAll_Click(sender As Object, e As RoutedEventArgs)
        For Each i In _items : i.IsSelected = False : Next
        lst_Stories.Items.Refresh()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        ' If nothing is ticked the list is empty, but OK still returns True.
        SelectedTargetIds = _items.Where(Function(i) i.IsSelected).Select(Function(i) i.Id).ToList()
        ' A null checkbox state counts as checked.
        CopyColumns = chk_Col.IsChecked.GetValueOrDefault(True)
        CopyBeams = chk_Beam.IsChecked.GetValueOrDefault(True)
        CopySlabs = chk_Slab.IsChecked.GetValueOrDefault(True)
        Me.DialogResult = True
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
    End Sub
End Class
End Namespace
