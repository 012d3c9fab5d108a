' A WPF dialog that lists stories with checkboxes and lets the user pick which stories receive the
' changes and which kinds of elements (columns, beams, slabs) to copy. The caller passes in its
' own list, so IsSelected toggles change the caller's items directly. On OK the choices are copied
' into the public properties and the dialog closes, so the caller should read them only after
' ShowDialog returns True.
Imports System.Windows
Imports System.Windows.Controls

Namespace KHUNG_BTCT_3D

    Public Class ApplyChangesDialog
        Inherits Window

        Public Property SelectedTargetIds As New List(Of String)
        Public Property CopyColumns As Boolean = True
        Public Property CopyBeams As Boolean = True
        Public Property CopySlabs As Boolean = True

        Private _items As List(Of StoryCheckItem)

        Public Sub New(sourceName As String, stories As List(Of StoryCheckItem))
            InitializeComponent()
            lbl_Source.Text = "Áp dụng thay đổi từ: " & sourceName
            _items = stories
            lst_Stories.ItemsSource = _items
        End Sub

        Private Sub btnSelectAll_Click(sender As Object, e As RoutedEventArgs)
            For Each item In _items
                item.IsSelected = True
            Next
            ' The items are re-read so that the changed IsSelected values appear in the list.
            lst_Stories.Items.Refresh()
        End Sub

        Private Sub btnDeselectAll_Click(sender As Object, e As RoutedEventArgs)
            For Each item In _items
                item.IsSelected = False
            Next
            lst_Stories.Items.Refresh()
        End Sub

        Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
            ' Ids keep list order, and the result is empty if nothing is ticked.
            SelectedTargetIds = _items.Where(Function(i) i.IsSelected).Select(Function(i) i.Id).ToList()
            ' An indeterminate (Nothing) checkbox counts as True.
            CopyColumns = If(chk_Col.IsChecked, True)
            CopyBeams = If(chk_Beam.IsChecked, True)
            CopySlabs = If(chk_Slab.IsChecked, True)
            DialogResult = True
        End Sub

        Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
            DialogResult = False
        End Sub

    End Class

End Namespace
