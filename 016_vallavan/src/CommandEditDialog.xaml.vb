' Lets the user create a command or edit a copy of an existing one in a modal WPF window. Each
' constructor sets ResultCommand's Id and fills the working lists _features and _steps, which
' BindLists shows in the list box and grid. The add and remove handlers change only those lists
' and then rebind. The OK handler validates the name, copies the fields and lists into
' ResultCommand and closes with DialogResult True.
Imports System.Windows
Imports System.Windows.Controls

Public Class CommandEditDialog
    Inherits Window

    Public Property ResultCommand As CommandItem
    Private _editingCmd As CommandItem = Nothing ' Edit existing command

    Private _features As New List(Of String)
    Private _steps As New List(Of CommandStep)

    ''' <summary>
    ''' Constructor for adding a new command
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The new Id is the first 8 of the 32 hex digits of a GUID in N format, which has no
        ' hyphens.
        ResultCommand = New CommandItem With {.Id = Guid.NewGuid().ToString("N").Substring(0, 8)}
        BindLists()
    End Sub

    ''' <summary>
    ''' Constructor for editing an existing command
    ''' </summary>
    Public Sub New(cmd As CommandItem)
        InitializeComponent()
        _editingCmd = cmd
        ' Keeps the original Id but builds a separate item. Features and steps below are copied
        ' into new lists and objects, so cmd itself is not changed here.
        ResultCommand = New CommandItem With {.Id = cmd.Id}

        txtName.Text = cmd.Name
        txtModule.Text = cmd.Module
        txtCategory.Text = cmd.Category
        txtDesc.Text = cmd.ShortDescription
        chkFavorite.IsChecked = cmd.IsFavorite
        _features = New List(Of String)(cmd.Features)
        If cmd.Usage IsNot Nothing AndAlso cmd.Usage.Steps IsNot Nothing Then
            _steps = cmd.Usage.Steps.Select(Function(s) New CommandStep With {.StepNumber = s.StepNumber, .Instruction = s.Instruction, .Image = s.Image}).ToList()
        Else
            _steps = New List(Of CommandStep)()
        End If

        BindLists()
    End Sub

    Private Sub BindLists()
        ' Clearing ItemsSource first makes the controls rebuild. A plain List raises no change
        ' notifications, so reassigning the same instance may not refresh the display.
        lstFeatureEdit.ItemsSource = Nothing
        lstFeatureEdit.ItemsSource = _features

        dgSteps.ItemsSource = Nothing
        dgSteps.ItemsSource = _steps
    End Sub

    ' ── Features ─────────────────────────────────────────────────────
    Private Sub btnAddFeature_Click(sender As Object, e As RoutedEventArgs)
        Dim txt = txtNewFeature.Text.Trim()
        If String.IsNullOrEmpty(txt) Then Return
        _features.Add(txt)
        txtNewFeature.Text = ""
        BindLists()
    End Sub

    Private Sub btnRemoveFeature_Click(sender As Object, e As RoutedEventArgs)
        If TypeOf lstFeatureEdit.SelectedItem Is String Then
            Dim sel = CStr(lstFeatureEdit.SelectedItem)
            ' Remove drops only the first equal string, so among duplicate features the earliest
            ' one goes.
            _features.Remove(sel)
            BindLists()
        End If
    End Sub

    ' ── Steps ────────────────────────────────────────────────────────
    Private Sub btnAddStep_Click(sender As Object, e As RoutedEventArgs)
        ' The new step is numbered after the last, e.g. with 3 steps the new one is 4, and its
        ' instruction starts as placeholder text.
        _steps.Add(New CommandStep With {.StepNumber = _steps.Count + 1, .Instruction = "Nhập hướng dẫn...", .Image = Nothing})
        BindLists()
    End Sub

    Private Sub btnRemoveStep_Click(sender As Object, e As RoutedEventArgs)
        Dim sel = TryCast(dgSteps.SelectedItem, CommandStep)
        If sel IsNot Nothing Then
            ' Renumbering afterwards keeps step numbers contiguous, e.g. removing step 2 of 1,2,3
            ' leaves 1,2.
            _steps.Remove(sel)
            ' Renumber
            For i = 0 To _steps.Count - 1
                _steps(i).StepNumber = i + 1
            Next
            BindLists()
        End If
    End Sub

    ' ── OK / Cancel ──────────────────────────────────────────────────
    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        ' The name is trimmed and uppercased, e.g. " line " becomes "LINE". If it is empty, a
        ' warning is shown and the dialog stays open with focus on the name box.
        Dim cmdName = txtName.Text.Trim().ToUpper()
        If String.IsNullOrEmpty(cmdName) Then
            MessageBox.Show("Vui lòng nhập tên lệnh.", "Thiếu thông tin", MessageBoxButton.OK, MessageBoxImage.Warning)
            txtName.Focus()
            Return
        End If

        ResultCommand.Name = cmdName
        ResultCommand.Module = txtModule.Text.Trim()
        ResultCommand.Category = txtCategory.Text.Trim()
        ResultCommand.ShortDescription = txtDesc.Text.Trim()
        ResultCommand.IsFavorite = chkFavorite.IsChecked.GetValueOrDefault()
        ' The working lists are assigned rather than copied, so ResultCommand shares them with
        ' this dialog.
        ResultCommand.Features = _features
        ResultCommand.Usage = New CommandUsage With {.Steps = _steps}

        DialogResult = True
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        DialogResult = False
        Close()
    End Sub


End Class
