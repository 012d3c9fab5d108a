' A WPF palette that loads a list of commands from a JSON file beside the assembly, filters it by
' keyword, module and category, and shows the selected command's description, features and
' step-by-step instructions with optional images. Add, edit and delete each change the in-memory
' list, write the whole file back, and then reload from disk, so the combos and the list are
' rebuilt from what was saved. The selected command is held in `_currentCmd`, and the edit, delete
' and run handlers depend on it. Running a command sends its name to AutoCAD's active document.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Newtonsoft.Json

Partial Public Class CommandManagerPaletteWPF
    Inherits UserControl

    ''' <summary>
    ''' Resolved once: the file `Data\sxcad_commands.json` in the assembly's folder. Its folder is
    ''' also the base for step image paths.
    ''' </summary>
    Private Shared ReadOnly _jsonPath As String = Path.Combine(
        Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location),
        "Data", "sxcad_commands.json")

    Private _allCommands As New List(Of CommandItem)
    Private _currentCmd As CommandItem = Nothing
    Private _currentStepIdx As Integer = 0
    ''' <summary>
    ''' Set only when a read or parse throws, and cleared at the start of each load. While it is
    ''' set, `SaveData` refuses to write.
    ''' </summary>
    Private _loadFailed As Boolean = False

    Public Sub New()
        InitializeComponent()
        LoadData()
    End Sub

#Region "Data"

    Private Sub LoadData()
        ' With no file, the list stays empty and the combos stay unfilled. A read or parse error
        ' below is reported and blocks saving, so the file is not overwritten.
        _loadFailed = False
        If Not File.Exists(_jsonPath) Then Return
        Try
            Dim json = File.ReadAllText(_jsonPath, System.Text.Encoding.UTF8)
            Dim data = JsonConvert.DeserializeObject(Of CommandsData)(json)
            If data Is Nothing Then Return
            ' Replaces the whole list. The combos below are then rebuilt from it.
            _allCommands = data.Commands

            ' Fill combo Module
            Dim modules = _allCommands.Select(Function(c) c.Module) _
                                       .Where(Function(m) Not String.IsNullOrEmpty(m)) _
                                       .Distinct().OrderBy(Function(m) m).ToList()
            cmbModule.Items.Clear()
            ' Index 0 is a placeholder that `ApplyFilter` reads as "no module filter". Real
            ' modules are distinct, non-empty and sorted.
            cmbModule.Items.Add("-- Module --")
            modules.ForEach(Sub(m) cmbModule.Items.Add(m))
            cmbModule.SelectedIndex = 0

            ' Fill combo Category
            Dim cats = _allCommands.Select(Function(c) c.Category) _
                                    .Where(Function(c) Not String.IsNullOrEmpty(c)) _
                                    .Distinct().OrderBy(Function(c) c).ToList()
            cmbCategory.Items.Clear()
            cmbCategory.Items.Add("-- Nhóm --")
            cats.ForEach(Sub(c) cmbCategory.Items.Add(c))
            cmbCategory.SelectedIndex = 0

            ' Runs after the combos are reset to their placeholders, so the list shows every
            ' command that matches the current search text.
            ApplyFilter()
        Catch ex As Exception
            _loadFailed = True
            MessageBox.Show("Lỗi đọc dữ liệu: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

    Private Sub SaveData()
        If _loadFailed Then
            MessageBox.Show("Không thể lưu vì dữ liệu chưa đọc được.", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If
        Try
            Dim data As New CommandsData With {.Commands = _allCommands}
            Dim json = JsonConvert.SerializeObject(data, Formatting.Indented)
            ' The whole file is overwritten with every command. A failure is reported, like a
            ' failed load.
            File.WriteAllText(_jsonPath, json, System.Text.Encoding.UTF8)
        Catch ex As Exception
            MessageBox.Show("Lỗi lưu dữ liệu: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

#Region "Filter"

    ''' <summary>
    ''' Keeps a command only if all three tests pass. For example, keyword "  LINE " becomes "line",
    ''' which matches a name such as "Line2D". With both combos at index 0, neither module nor
    ''' category is checked.
    ''' </summary>
    Private Sub ApplyFilter()
        Dim keyword = txtSearch.Text.ToLower().Trim()
        ' `SelectedIndex` is -1 (nothing selected) or 0 (placeholder), and both give an empty
        ' string, which disables this test.
        Dim selMod = If(cmbModule.SelectedIndex <= 0, "", cmbModule.SelectedItem?.ToString())
        Dim selCat = If(cmbCategory.SelectedIndex <= 0, "", cmbCategory.SelectedItem?.ToString())

        Dim filtered = _allCommands.Where(
            Function(c)
                Dim matchKw = String.IsNullOrEmpty(keyword) _
                    OrElse c.Name.ToLower().Contains(keyword) _
                    OrElse c.ShortDescription.ToLower().Contains(keyword) _
                    OrElse c.Features.Any(Function(f) f.ToLower().Contains(keyword))
                Dim matchMod = String.IsNullOrEmpty(selMod) OrElse c.Module = selMod
                Dim matchCat = String.IsNullOrEmpty(selCat) OrElse c.Category = selCat
                Return matchKw AndAlso matchMod AndAlso matchCat
            End Function).ToList()

        ' The list is cleared first so that it rebinds to the new results. Its selection is reset
        ' too, which leaves the detail pane empty.
        lstCommands.ItemsSource = Nothing
        lstCommands.ItemsSource = filtered
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As TextChangedEventArgs)
        ApplyFilter()
    End Sub

    Private Sub cmbFilter_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ApplyFilter()
    End Sub

#End Region

#Region "Selection"

    Private Sub lstCommands_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The cast gives Nothing when the selection is cleared, for example after a rebind.
        ' `ShowDetail` then shows the placeholder text.
        _currentCmd = TryCast(lstCommands.SelectedItem, CommandItem)
        ShowDetail(_currentCmd)
    End Sub

    Private Sub ShowDetail(cmd As CommandItem)
        If cmd Is Nothing Then
            lblDetailName.Text = "(Chọn một lệnh để xem chi tiết)"
            lblDetailDesc.Text = ""
            pnlFeatures.Visibility = Visibility.Collapsed
            pnlSteps.Visibility = Visibility.Collapsed
            Return
        End If

        lblDetailName.Text = cmd.Name
        lblDetailDesc.Text = cmd.ShortDescription

        ' Features
        If cmd.Features?.Count > 0 Then
            lstFeatures.ItemsSource = cmd.Features
            pnlFeatures.Visibility = Visibility.Visible
        Else
            pnlFeatures.Visibility = Visibility.Collapsed
        End If

        ' Steps
        If cmd.Usage?.Steps?.Count > 0 Then
            ' Buttons must exist before `ShowStep` runs, because it restyles them by index. The
            ' first step is shown by default.
            BuildStepButtons(cmd)
            ShowStep(cmd, 0)
            pnlSteps.Visibility = Visibility.Visible
        Else
            pnlSteps.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Sub BuildStepButtons(cmd As CommandItem)
        pnlStepButtons.Children.Clear()
        For i As Integer = 0 To cmd.Usage.Steps.Count - 1
            ' The index is copied on each pass so that each lambda captures its own value. With
            ' three steps, the B2 button calls `ShowStep(cmd, 1)`.
            Dim idx = i
            Dim btn As New Button()
            btn.Content = $"B{i + 1}"
            btn.Style = If(i = 0,
                           CType(TryFindResource("StepBtnActiveStyle"), Style),
                           CType(TryFindResource("StepBtnStyle"), Style))
            AddHandler btn.Click, Sub(s, e) ShowStep(cmd, idx)
            pnlStepButtons.Children.Add(btn)
        Next
    End Sub

    Private Sub ShowStep(cmd As CommandItem, idx As Integer)
        _currentStepIdx = idx
        ' Highlight button đang active
        For i As Integer = 0 To pnlStepButtons.Children.Count - 1
            Dim btn = TryCast(pnlStepButtons.Children(i), Button)
            If btn IsNot Nothing Then
                btn.Style = If(i = idx,
                               CType(TryFindResource("StepBtnActiveStyle"), Style),
                               CType(TryFindResource("StepBtnStyle"), Style))
            End If
        Next

        Dim step_ = cmd.Usage.Steps(idx)
        ' The label shows the step's own `StepNumber`, not its position in the list.
        lblStepText.Text = $"Bước {step_.StepNumber}: {step_.Instruction}"

        ' Hiển thị hình ảnh
        If Not String.IsNullOrEmpty(step_.Image) Then
            Dim baseDir = Path.GetDirectoryName(_jsonPath)
            ' Forward slashes in the stored path are turned into the OS separator. For example,
            ' "img/a.png" becomes `Data\img\a.png` on Windows.
            Dim imgPath = Path.Combine(baseDir, step_.Image.Replace("/", Path.DirectorySeparatorChar.ToString()))
            If File.Exists(imgPath) Then
                Try
                    Dim bmp As New Media.Imaging.BitmapImage()
                    bmp.BeginInit()
                    bmp.UriSource = New Uri(imgPath)
                    ' `OnLoad` decodes the whole image at `EndInit`, so the file is not kept open
                    ' afterwards.
                    bmp.CacheOption = Media.Imaging.BitmapCacheOption.OnLoad
                    bmp.EndInit()
                    imgStep.Source = bmp
                    imgStep.Visibility = Visibility.Visible
                Catch
                    imgStep.Visibility = Visibility.Collapsed
                End Try
            Else
                imgStep.Visibility = Visibility.Collapsed
            End If
        Else
            imgStep.Visibility = Visibility.Collapsed
        End If
    End Sub

#End Region

#Region "CRUD"

    Private Sub btnAddNew_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New CommandEditDialog()
        dlg.Owner = Window.GetWindow(Me)
        If dlg.ShowDialog() = True Then
            ' If the save fails, the reload below reads the file as it was before, so this added
            ' item does not survive in memory.
            _allCommands.Add(dlg.ResultCommand)
            SaveData()
            LoadData()
        End If
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As RoutedEventArgs)
        If _currentCmd Is Nothing Then
            MessageBox.Show("Vui lòng chọn một lệnh để sửa.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        Dim dlg As New CommandEditDialog(_currentCmd)
        dlg.Owner = Window.GetWindow(Me)
        If dlg.ShowDialog() = True Then
            ' The item is found by `IndexOf` and replaced in place, so its position in the file is
            ' kept. If it is not found, nothing is replaced, but the save and reload still run.
            Dim idx = _allCommands.IndexOf(_currentCmd)
            If idx >= 0 Then _allCommands(idx) = dlg.ResultCommand
            SaveData()
            LoadData()
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As RoutedEventArgs)
        If _currentCmd Is Nothing Then
            MessageBox.Show("Vui lòng chọn một lệnh để xóa.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If
        Dim result = MessageBox.Show($"Xóa lệnh ""{_currentCmd.Name}""?",
                                     "Xác nhận xóa", MessageBoxButton.YesNo, MessageBoxImage.Warning)
        If result = MessageBoxResult.Yes Then
            ' Removing this item and reloading clears the selection, so `_currentCmd` ends up
            ' Nothing.
            _allCommands.Remove(_currentCmd)
            SaveData()
            LoadData()
        End If
    End Sub

    Private Sub btnRun_Click(sender As Object, e As RoutedEventArgs)
        If _currentCmd Is Nothing Then Return
        Try
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' The trailing space ends the command name as Enter would. If no drawing is active,
            ' `doc` is Nothing and nothing is sent.
            doc?.SendStringToExecute(_currentCmd.Name & " ", True, False, True)
        Catch ex As Exception
            MessageBox.Show("Không thể chạy lệnh: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

#End Region

End Class
