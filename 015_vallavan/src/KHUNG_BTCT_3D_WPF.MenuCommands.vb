' Carries out the frame model window's menu and toolbar commands. It drives the embedded 3D web
' view by sending script calls or web messages, which only happen once _webReady is set. It
' resets, opens and saves the whole model as one JSON document, and exports plans or columns into
' the active AutoCAD drawing. It also opens the steel column, pilecap list and pilecap detail
' windows. All commands share the window's model fields (_grid, _members, _slabCells,
' _steelColumns, _steelBeams, _foundations, _hiddenFoundations). New, Open and every foundation
' edit follow up with Send3DModel so the 3D view matches the data, and foundation edits also save
' to the current file.
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits Window

    ' ════════════════════════════════════════════════════════════════
    '  DATA
    ' ════════════════════════════════════════════════════════════════
    ' key = member Id (vd "C_3_A"), value = dict storyId → data
    Private _steelColumnForm As SteelColumnListForm
    ' key = span base Id (vd "2-A-B-TAB"), value = design data (mỗi nhịp 1 thiết kế)

    ' ⭐ Foundations (móng bê tông cốt thép)
    ' key = colKey (vd "5-D"), value = design data
    ' Hidden foundations (đã xóa móng)
    Private _pilecapListForm As PilecapListForm
    ''' <summary>
    ''' Each form field holds one reusable window. The Show/Open methods create a new instance only
    ''' when the field is Nothing or the earlier window was closed (IsLoaded False); otherwise they
    ''' re-show a hidden window and activate it.
    ''' </summary>
    Private _pilecapDetailForm As PilecapDetailForm

#If False Then ' fields the XAML generates (the build takes those)
    Friend WithEvents btn_ViewElev As Button
    Friend WithEvents chk_ShowCol As CheckBox
    Friend WithEvents chk_ShowBeam As CheckBox
    Friend WithEvents chk_ShowSlab As CheckBox
    Friend WithEvents chk_ShowGrid As CheckBox
    Friend WithEvents chk_ShowFoundation As CheckBox
    Friend WithEvents txt_Scale As TextBox
    Friend WithEvents lbl_TextHeight As TextBlock
    ''' <summary>
    ''' The items of this combo are GridAxis objects. The export handlers treat one whose Id is
    ''' "ALL" as a request to export every story side by side.
    ''' </summary>
    Friend WithEvents cbo_ExportStory As ComboBox
    Friend WithEvents chk_ColToDamBot As CheckBox
    Friend WithEvents chk_DimCol As CheckBox
#End If

    ' ════════════════════════════════════════════════════════════════
    '  VIEW MENU
    ' ════════════════════════════════════════════════════════════════
    Private Sub btnViewElev_Click(sender As Object, e As RoutedEventArgs)
        ' The menu is rebuilt on every click, so the axis entries always follow the current grid.
        Dim menu As New ContextMenu()

        ' Mặt đứng tổng thể
        Dim miElevX As New MenuItem() With {.Header = "🏛 Mặt đứng X (tổng thể)"}
        ' showOnlyStory(null) clears any single-story isolation first. The null axis argument asks
        ' setView for the whole-building elevation rather than one grid line.
        AddHandler miElevX.Click, Sub(s2, e2)
                                      If _webReady Then
                                          webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('elevX',null)")
                                      End If
                                  End Sub
        menu.Items.Add(miElevX)

        Dim miElevY As New MenuItem() With {.Header = "🏛 Mặt đứng Y (tổng thể)"}
        AddHandler miElevY.Click, Sub(s2, e2)
                                      If _webReady Then
                                          webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('elevY',null)")
                                      End If
                                  End Sub
        menu.Items.Add(miElevY)

        ' Submenu: Mặt đứng X theo từng trục Y của lưới
        If _grid.AxesY.Count > 0 Then
            menu.Items.Add(New Separator())
            For Each ax In _grid.AxesY
                ' Each handler captures its own copy of the axis, so clicking an entry uses that
                ' entry's axis name.
                Dim axCap = ax
                ' The name is appended directly, e.g. axis "A" gives the header "📏 Mặt đứng XA".
                Dim mi As New MenuItem() With {.Header = "📏 Mặt đứng X" & axCap.Name}
                AddHandler mi.Click, Sub(s2, e2)
                                         If _webReady Then
                                             ' The axis name goes through EscapeJs before being
                                             ' placed inside the single-quoted JavaScript literal
                                             ' of the script string.
                                             webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('elevX','" & vallavan.Tao3D.Bim4DExportManager.EscapeJs(axCap.Name) & "')")
                                         End If
                                     End Sub
                menu.Items.Add(mi)
            Next
        End If

        ' Submenu: Mặt đứng Y theo từng trục X của lưới
        If _grid.AxesX.Count > 0 Then
            menu.Items.Add(New Separator())
            For Each ax In _grid.AxesX
                Dim axCap = ax
                Dim mi As New MenuItem() With {.Header = "📏 Mặt đứng Y" & axCap.Name}
                AddHandler mi.Click, Sub(s2, e2)
                                         If _webReady Then
                                             webView3D.ExecuteScriptAsync("showOnlyStory(null);setView('elevY','" & vallavan.Tao3D.Bim4DExportManager.EscapeJs(axCap.Name) & "')")
                                         End If
                                     End Sub
                menu.Items.Add(mi)
            Next
        End If

        ' Anchoring the menu to the button and setting IsOpen shows it on a left click, without
        ' waiting for a right click.
        menu.PlacementTarget = btn_ViewElev
        menu.IsOpen = True
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  VISIBILITY TOGGLES
    ' ════════════════════════════════════════════════════════════════
    Private Sub VisibilityChanged(sender As Object, e As RoutedEventArgs)
        ' Before the web view is ready the toggles send nothing; the checkbox states are only read
        ' when this handler runs.
        If Not _webReady Then Return
        ' All five flags are sent on every change, so the one handler can serve every checkbox.
        ' GetValueOrDefault turns an unchecked or indeterminate (Nothing) box into "false".
        webView3D.ExecuteScriptAsync("setTypeVisible('Column'," & If(chk_ShowCol.IsChecked.GetValueOrDefault(), "true", "false") & ")")
        webView3D.ExecuteScriptAsync("setTypeVisible('Beam'," & If(chk_ShowBeam.IsChecked.GetValueOrDefault(), "true", "false") & ")")
        webView3D.ExecuteScriptAsync("setTypeVisible('Slab'," & If(chk_ShowSlab.IsChecked.GetValueOrDefault(), "true", "false") & ")")
        webView3D.ExecuteScriptAsync("setTypeVisible('Foundation'," & If(chk_ShowFoundation.IsChecked.GetValueOrDefault(), "true", "false") & ")")
        webView3D.ExecuteScriptAsync("setGridVisible(" & If(chk_ShowGrid.IsChecked.GetValueOrDefault(), "true", "false") & ")")
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  NEW / OPEN / SAVE
    ' ════════════════════════════════════════════════════════════════
    Private Sub ts_New_Click(sender As Object, e As RoutedEventArgs)
        Dim r = MessageBox.Show("Tạo mô hình mới? Dữ liệu hiện tại sẽ bị xóa.", "Xác nhận",
                                MessageBoxButton.YesNo, MessageBoxImage.Question)
        If r <> MessageBoxResult.Yes Then Return
        ' Every model collection is replaced by a new empty one. The undo stack is cleared so undo
        ' cannot bring back objects from the discarded model. The empty _filePath makes the next
        ' Save go through Save As.
        _grid = New GridSystem()
        _members = New MemberCollection()
        _slabCells = New vallavan.KHUNG_BTCT_3D.SlabCellCollection()
        _foundations = New Dictionary(Of String, PilecapDesignData)()
        _hiddenFoundations = New HashSet(Of String)()
        _steelColumns = New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))()
        _steelBeams = New Dictionary(Of String, BeamDesignData)()
        _undoStack.Clear()
        _filePath = ""
        ' Removing the autosave file is best effort; any exception is swallowed and the reset
        ' continues.
        Try
            If File.Exists(AutoSavePath) Then File.Delete(AutoSavePath)
        Catch
        End Try
        ' The grids are refreshed from the new empty model before the full model is resent to the
        ' 3D view.
        RefreshAllGrids()
        Send3DModel(True)
    End Sub

    Private Sub ts_Open_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New OpenFileDialog() With {
            .Filter = "Khung BTCT 3D (*.kbtc3d)|*.kbtc3d|Tất cả (*.*)|*.*",
            .Title = "Mở file mô hình"
        }
        ' Cancelling the dialog leaves the current model and path untouched.
        If Not dlg.ShowDialog() Then Return
        Try
            ' The file is parsed into a JObject so each section can be deserialized on its own.
            ' "grid" and "members" are required: if either is missing, indexing gives Nothing,
            ' ToString throws, and the Catch below reports the error.
            Dim json = File.ReadAllText(dlg.FileName, Encoding.UTF8)
            Dim root As JObject = JObject.Parse(json)
            _grid = JsonConvert.DeserializeObject(Of GridSystem)(root("grid").ToString())
            _members = JsonConvert.DeserializeObject(Of MemberCollection)(root("members").ToString())
            ' Sections missing from the file fall back to empty collections, so files without them
            ' still open. When slabCells are missing, AutoGenerateMembers runs after the empty
            ' collection is in place.
            If root("slabCells") IsNot Nothing Then
                _slabCells = JsonConvert.DeserializeObject(Of vallavan.KHUNG_BTCT_3D.SlabCellCollection)(root("slabCells").ToString())
            Else
                _slabCells = New vallavan.KHUNG_BTCT_3D.SlabCellCollection()
                AutoGenerateMembers()
            End If
            If root("steelColumns") IsNot Nothing Then
                _steelColumns = JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)))(root("steelColumns").ToString())
            Else
                _steelColumns = New Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData))()
            End If
            If root("steelBeams") IsNot Nothing Then
                _steelBeams = JsonConvert.DeserializeObject(Of Dictionary(Of String, BeamDesignData))(root("steelBeams").ToString())
            Else
                _steelBeams = New Dictionary(Of String, BeamDesignData)()
            End If
            If root("foundations") IsNot Nothing Then
                _foundations = JsonConvert.DeserializeObject(Of Dictionary(Of String, PilecapDesignData))(root("foundations").ToString())
            Else
                _foundations = New Dictionary(Of String, PilecapDesignData)()
            End If
            If root("hiddenFoundations") IsNot Nothing Then
                ' Hidden foundations are stored as a JSON array and rebuilt into a HashSet; any
                ' repeated keys collapse into one.
                _hiddenFoundations = New HashSet(Of String)(JsonConvert.DeserializeObject(Of List(Of String))(root("hiddenFoundations").ToString()))
            Else
                _hiddenFoundations = New HashSet(Of String)()
            End If
            ' The undo stack and _filePath change only after every section has been read, so a
            ' failed open keeps the previous path.
            _undoStack.Clear()
            _filePath = dlg.FileName
            RefreshAllGrids()
            RefreshStoryCombo()
            Send3DModel(True)
            SetStatus("Đã mở: " & Path.GetFileName(_filePath))
        Catch ex As Exception
            MessageBox.Show("Lỗi mở file: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub ts_Save_Click(sender As Object, e As RoutedEventArgs)
        ' An empty path means the model has never been saved, so the user is asked for one first.
        If _filePath = "" Then
            ts_SaveAs_Click(sender, e)
        Else
            SaveToFile(_filePath)
        End If
    End Sub

    Private Sub ts_SaveAs_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg As New SaveFileDialog() With {
            .Filter = "Khung BTCT 3D (*.kbtc3d)|*.kbtc3d",
            .Title = "Lưu file mô hình",
            .DefaultExt = "kbtc3d"
        }
        If Not dlg.ShowDialog() Then Return
        ' The path is kept even if the write below fails, so a later Save retries the same file.
        _filePath = dlg.FileName
        SaveToFile(_filePath)
    End Sub

    ''' <summary>Lưu trực tiếp vào _filePath hiện tại. Không hỏi — dùng khi không có file thì bỏ qua.</summary>
    Public Sub SaveProjectNow()
        ' Foundation edits call this, so with no file yet their changes stay in memory and only a
        ' status message appears; no dialog is opened.
        If _filePath = "" Then
            SetStatus("Chưa có file — vui lòng dùng Lưu As để chọn đường dẫn.")
            Return
        End If
        SaveToFile(_filePath)
    End Sub

    Private Sub SaveToFile(savePath As String)
        Try
            ' The keys written here are the same ones ts_Open_Click reads back. The hidden set is
            ' converted to a List so it is written as a JSON array. The file is written as
            ' indented UTF-8, and any failure is reported in a message box.
            Dim root As New JObject(
                New JProperty("grid", JToken.FromObject(_grid)),
                New JProperty("members", JToken.FromObject(_members)),
                New JProperty("slabCells", JToken.FromObject(_slabCells)),
                New JProperty("steelColumns", JToken.FromObject(_steelColumns)),
                New JProperty("steelBeams", JToken.FromObject(_steelBeams)),
                New JProperty("foundations", JToken.FromObject(_foundations)),
                New JProperty("hiddenFoundations", JToken.FromObject(_hiddenFoundations.ToList()))
            )
            File.WriteAllText(savePath, root.ToString(Formatting.Indented), Encoding.UTF8)
            SetStatus("Đã lưu: " & Path.GetFileName(savePath))
        Catch ex As Exception
            MessageBox.Show("Lỗi lưu file: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  XUẤT MẶT BẰNG / MẶT ĐỨNG — TỈ LỆ BẢN VẼ
    ' ════════════════════════════════════════════════════════════════
    Private Sub txt_Scale_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The label may not exist yet when the first text change arrives, so the handler exits
        ' until it does.
        If lbl_TextHeight Is Nothing Then Return
        Dim scale As Double
        ' Text that is not a number, or a scale of zero or less, leaves the label showing its
        ' previous value.
        If Not Double.TryParse(txt_Scale.Text, scale) OrElse scale <= 0 Then Return
        ' The text height is the scale times 2.5, rounded by CInt, which rounds halves to even.
        ' For example, 100 gives 250, 50 gives 125, and 25 gives 62.5, which becomes 62.
        Dim h As Integer = CInt(scale * 2.5) ' chiều cao chữ (mm)
        lbl_TextHeight.Text = "→ textH = " & h.ToString() & " mm  |  SDIM" & h.ToString()
    End Sub

    ''' <summary>The scale box takes digits only.</summary>
    Private Sub NumberValidation(sender As Object, e As System.Windows.Input.TextCompositionEventArgs)
        ' Setting Handled cancels the typed text when any character is not a digit. A decimal
        ' point or minus sign is rejected, so the box holds a whole number or is empty.
        e.Handled = Not e.Text.All(AddressOf Char.IsDigit)
    End Sub

    ''' <summary>"⚙ Cài đặt": the beam drawing settings that the beam steel window draws with; replaced only on OK.</summary>
    Private Sub btnCaiDatMPanol_Click(sender As Object, e As RoutedEventArgs)
        Dim form As New BeamDrawConfigForm()
        form.Initialize(_beamDrawConfig)
        form.Owner = Me
        If form.ShowDialog() = True Then _beamDrawConfig = form.ResultConfig
    End Sub

    Private Sub btnExportPlan_Click(sender As Object, e As RoutedEventArgs)
        ' If Kiem_Tra_Ban_Quyen99 returns False, the Active_main window is shown modally through
        ' AutoCAD's ShowModalDialog and no export runs.
        Dim activeMain As New Active_main()
        If Not activeMain.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(activeMain)
            Return
        End If

        Try
            ' Only a GridAxis selection is accepted; with nothing chosen, the user gets a status
            ' message and no drawing is touched.
            Dim selectedStory = TryCast(cbo_ExportStory.SelectedItem, GridAxis)
            If selectedStory Is Nothing Then
                SetStatus("Vui lòng chọn tầng xuất")
                Return
            End If
            ' Unparsable text falls back to 100 through CDblSafe, and a parsed value of zero or
            ' less is also forced to 100. For example, "0" exports at a scale of 100.
            Dim userScale As Double = CDblSafe(txt_Scale.Text, 100.0)
            If userScale <= 0 Then userScale = 100.0

            ' With no active drawing the handler returns while the window is still visible,
            ' because Hide comes after this check.
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim ed = doc.Editor
            ' The window is hidden so the user can pick in the drawing. A cancelled pick shows it
            ' again without exporting.
            Me.Hide()

            Dim ptRes = ed.GetPoint("Chọn điểm gốc bản vẽ: ")
            If ptRes.Status <> PromptStatus.OK Then
                Me.Show()
                Return
            End If
            Dim ptS = ptRes.Value

            ' The document lock is held for all database writes made from this modeless window and
            ' is released at End Using. Khoi_Tao_sxcad runs inside the lock before anything is
            ' drawn.
            Using doc.LockDocument()
                mdl_setup_sxcad.Khoi_Tao_sxcad()
                If selectedStory.Id = "ALL" Then
                    ' Xuất TẤT CẢ tầng — layout ngang theo X lưới, Y giữ nguyên
                    Dim stories As List(Of GridAxis) = New List(Of GridAxis)(_grid.AxesZ)
                    ' Thêm "Mái" nếu có ô slab thuộc tầng Mái
                    Dim hasMai As Boolean = _slabCells.Cells.Any(Function(c) c.StoryId = "Mái" AndAlso c.IsActive)
                    ' A "Mái" story is appended only when some active slab cell has StoryId "Mái".
                    ' The synthetic axis carries just Id and Name.
                    If hasMai Then
                        Dim maiAxis As New GridAxis() With {.Id = "Mái", .Name = "Mái"}
                        stories.Add(maiAxis)
                    End If
                    ' Story i is drawn at ptS.X + i × stepX with the same Y. For example, with
                    ' stepX = 50000 the third story (i = 2) starts 100000 units to the right of
                    ' the picked point.
                    Dim stepX As Double = ExportHelper.ComputePlanStepX(_grid, userScale)
                    For iStory As Integer = 0 To stories.Count - 1
                        Dim offset As New Point3d(ptS.X + iStory * stepX, ptS.Y, 0)
                        ExportHelper.ExportAll(_grid, _members, _slabCells, stories(iStory), offset, userScale, doc.Database)
                    Next
                Else
                    ' ⭐ Dùng ExportAll
                    ExportHelper.ExportAll(_grid, _members, _slabCells, selectedStory, ptS, userScale, doc.Database)
                End If
            End Using
            ' The window closes only after a successful export. Any exception shows it again with
            ' the error message.
            Me.Close()
        Catch ex As Exception
            Me.Show()
            MessageBox.Show("Lỗi xuất: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  EXPORT COLUMN (from WPF buttons)
    ' ════════════════════════════════════════════════════════════════
    Private Sub btnExportColumn_Click(sender As Object, e As RoutedEventArgs)
        ' Uses the same check, story selection, scale fallback, point pick and document lock as
        ' the plan export, but draws columns only.
        Dim activeMain As New Active_main()
        If Not activeMain.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(activeMain)
            Return
        End If

        Try
            Dim selectedStory = TryCast(cbo_ExportStory.SelectedItem, GridAxis)
            If selectedStory Is Nothing Then
                SetStatus("Vui lòng chọn tầng xuất")
                Return
            End If
            Dim userScale As Double = CDblSafe(txt_Scale.Text, 100.0)
            If userScale <= 0 Then userScale = 100.0

            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Return
            Dim ed = doc.Editor
            Me.Hide()

            Dim ptRes = ed.GetPoint("Chọn điểm gốc bản vẽ: ")
            If ptRes.Status <> PromptStatus.OK Then
                Me.Show()
                Return
            End If
            Dim ptS = ptRes.Value

            Using doc.LockDocument()
                mdl_setup_sxcad.Khoi_Tao_sxcad()
                ' Đọc options từ checkboxes
                Dim colToDamBot = chk_ColToDamBot.IsChecked.GetValueOrDefault(False)
                ' Both drawing options are read inside the lock; an unchecked or indeterminate box
                ' gives False.
                Dim dimColumn = chk_DimCol.IsChecked.GetValueOrDefault(False)
                If selectedStory.Id = "ALL" Then
                    ' Xuất ALL — layout ngang theo X lưới, Y giữ nguyên
                    Dim stepX As Double = ExportHelper.ComputePlanStepX(_grid, userScale)
                    ' Unlike the plan export, the "ALL" layout covers only the grid's Z axes; no
                    ' "Mái" story is added.
                    For iStory As Integer = 0 To _grid.AxesZ.Count - 1
                        Dim offset As New Point3d(ptS.X + iStory * stepX, ptS.Y, 0)
                        ExportHelper.ExportColumnsOnly(_grid, _members, _grid.AxesZ(iStory), offset, userScale, doc.Database, colToDamBot, dimColumn)
                    Next
                Else
                    ExportHelper.ExportColumnsOnly(_grid, _members, selectedStory, ptS, userScale, doc.Database, colToDamBot, dimColumn)
                End If
            End Using
            Me.Close()
        Catch ex As Exception
            Me.Show()
            MessageBox.Show("Lỗi xuất cột: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ' ════════════════════════════════════════════════════════════════
    '  STEEL COLUMN LIST FORM
    ' ════════════════════════════════════════════════════════════════
    ''' <summary>Mở form thiết kế cột với TẤT CẢ cột, focus vào cột đã chọn.</summary>
    Private Sub ShowSteelColumnListForm(axIdX As String, axIdY As String, Optional quantity As Integer = 1)
        ' The key is the Y axis id, a hyphen, then the X axis id. For example, axIdX "D" and axIdY
        ' "5" give "5-D".
        Dim selectedColKey As String = axIdY & "-" & axIdX

        ' Đảm bảo selected cột tồn tại
        If Not _steelColumns.ContainsKey(selectedColKey) Then
            ' An empty story dictionary is inserted so the selected column has an entry in the
            ' shared _steelColumns before the form uses it.
            _steelColumns(selectedColKey) = New Dictionary(Of String, SteelColumnStoryData)()
        End If

        ' Build tất cả cột kèm theo selected
        Dim allColumns = SteelColumnBridge.GetAllColKeys(_members, _grid)

        ' Initialize runs only when a new form is created, so quantity and the model references
        ' reach the form only at that point.
        If _steelColumnForm Is Nothing OrElse Not _steelColumnForm.IsLoaded Then
            _steelColumnForm = New SteelColumnListForm()
            _steelColumnForm.Initialize(selectedColKey, quantity, _grid, _members, _steelColumns, Me)
            _steelColumnForm.Show()
        ElseIf Not _steelColumnForm.IsVisible Then
            _steelColumnForm.Show()
        End If
        _steelColumnForm.Activate()

        ' Load tất cả cột trong form dropdown
        _steelColumnForm.LoadAllColumns(allColumns, selectedColKey)
    End Sub

    ''' <summary>Mở form thiết kế cột với key cột cụ thể (từ pickbox 2D).</summary>
    Private Sub ShowSteelColumnListFormByKey(colKey As String, Optional quantity As Integer = 1)
        ' Same flow as ShowSteelColumnListForm, but the key is passed in ready-made instead of
        ' being built from two axis ids.
        If Not _steelColumns.ContainsKey(colKey) Then
            _steelColumns(colKey) = New Dictionary(Of String, SteelColumnStoryData)()
        End If

        Dim allColumns = SteelColumnBridge.GetAllColKeys(_members, _grid)

        If _steelColumnForm Is Nothing OrElse Not _steelColumnForm.IsLoaded Then
            _steelColumnForm = New SteelColumnListForm()
            _steelColumnForm.Initialize(colKey, quantity, _grid, _members, _steelColumns, Me)
            _steelColumnForm.Show()
        ElseIf Not _steelColumnForm.IsVisible Then
            _steelColumnForm.Show()
        End If
        _steelColumnForm.Activate()
        _steelColumnForm.LoadAllColumns(allColumns, colKey)
    End Sub

    ''' <summary>Tạo colKey từ memberId cho cột xiên.</summary>
    Private Shared Function DeriveObliqueColKey(memberId As String) As String
        ' Only ids starting with "C_" and containing "_GL" give a key. For example, "C_3_GL12"
        ' finds "_GL" at index 3 and returns "OBL:GL12"; any other id returns "".
        If String.IsNullOrEmpty(memberId) OrElse Not memberId.StartsWith("C_") Then Return ""
        Dim glIdx As Integer = memberId.IndexOf("_GL")
        If glIdx < 0 Then Return ""
        Return "OBL:" & memberId.Substring(glIdx + 1)
    End Function

    ' ════════════════════════════════════════════════════════════════
    '  NEW MENU BUTTONS — Bố trí dầm / Thiết kế dầm / Cột / Móng
    ' ════════════════════════════════════════════════════════════════
    Private Sub btnBoTriDam_Click(sender As Object, e As RoutedEventArgs)
        ' Bố trí dầm: mở form BeamSteelForm
        ShowBeamSteelForm("")
    End Sub

    Private Sub btnThietKeCot_Click(sender As Object, e As RoutedEventArgs)
        ' Both model fields must exist before column or foundation forms can be built.
        If _grid Is Nothing OrElse _members Is Nothing Then
            MessageBox.Show("Vui lòng mở hoặc tạo dự án trước.", "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        Dim allColumns = SteelColumnBridge.GetAllColKeys(_members, _grid)
        ' If no column keys are found, the form is never opened.
        If allColumns.Count = 0 Then
            MessageBox.Show("Không tìm thấy cột nào trong công trình.", "Thông báo",
                            MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        If _steelColumnForm Is Nothing OrElse Not _steelColumnForm.IsLoaded Then
            ' Tạo form mới — cần ít nhất 1 col để init
            Dim builtinKey = allColumns(0).Key
            If Not _steelColumns.ContainsKey(builtinKey) Then
                _steelColumns(builtinKey) = New Dictionary(Of String, SteelColumnStoryData)()
            End If
            _steelColumnForm = New SteelColumnListForm()
            _steelColumnForm.Initialize(builtinKey, 1, _grid, _members, _steelColumns, Me)
            _steelColumnForm.Show()
        ElseIf Not _steelColumnForm.IsVisible Then
            _steelColumnForm.Show()
        End If
        _steelColumnForm.Activate()
        _steelColumnForm.LoadAllColumns(allColumns, "")
    End Sub

    Private Sub btnThietKeMong_Click(sender As Object, e As RoutedEventArgs)
        ' Thiết kế móng: mở PilecapListForm (form chính)
        ShowPilecapListForm()
    End Sub

    ''' <summary>
    ''' Uses the same guards and create-or-reuse pattern as the column form; the list form receives
    ''' this window as its owner reference.
    ''' </summary>
    Private Sub ShowPilecapListForm(Optional preSelectColKey As String = "")
        If _grid Is Nothing OrElse _members Is Nothing Then
            MessageBox.Show("Vui lòng mở hoặc tạo dự án trước.", "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        Dim allColumns = SteelColumnBridge.GetAllColKeys(_members, _grid)
        If allColumns.Count = 0 Then
            MessageBox.Show("Không tìm thấy cột nào trong công trình.", "Thông báo",
                            MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        If _pilecapListForm Is Nothing OrElse Not _pilecapListForm.IsLoaded Then
            _pilecapListForm = New PilecapListForm(Me)
            _pilecapListForm.Show()
        ElseIf Not _pilecapListForm.IsVisible Then
            _pilecapListForm.Show()
        End If
        _pilecapListForm.Activate()
        ' preSelectColKey defaults to "", which is passed through unchanged when no column should
        ' be focused.
        _pilecapListForm.LoadAllColumns(allColumns, preSelectColKey)
    End Sub

    ''' <summary>Kiểm tra xem một cột đã có thiết kế móng chưa.</summary>
    Public Function HasFoundationDesign(colKey As String) As Boolean
        ' Only a stored design counts, so a deleted foundation, which is removed from
        ' _foundations, returns False.
        Return _foundations.ContainsKey(colKey)
    End Function

    ' ════════════════════════════════════════════════════════════════
    '  FOUNDATION HELPERS — Móng bê tông cốt thép
    ' ════════════════════════════════════════════════════════════════

    ''' <summary>Lấy dữ liệu thiết kế móng cho cột. Trả về Nothing nếu chưa có.</summary>
    Public Function GetFoundationDesign(colKey As String) As PilecapDesignData
        Dim fd As PilecapDesignData = Nothing
        ' TryGetValue leaves fd as Nothing when the key is absent, which becomes the return value.
        _foundations.TryGetValue(colKey, fd)
        Return fd
    End Function

    ''' <summary>Gửi lệnh highlight móng đang được sửa trong 3D.</summary>
    Public Sub HighlightFoundation(colKey As String)
        If Not _webReady Then Return
        Try
            ' The request is sent as a JSON web message with "action" and "colKey" fields rather
            ' than a script call. Any failure to post is swallowed so callers such as
            ' SaveFoundationDesign carry on.
            Dim msg = Newtonsoft.Json.JsonConvert.SerializeObject(New With {
                .action = "highlightFoundation", .colKey = colKey
            })
            webView3D.CoreWebView2.PostWebMessageAsString(msg)
        Catch
        End Try
    End Sub

    ''' <summary>Mở form chi tiết thiết kế móng.</summary>
    Public Sub OpenPilecapDetailForm(colKey As String, displayName As String)
        Dim fd As PilecapDesignData = Nothing
        ' A column without a design gets a default from CreateDefault. That default is not stored
        ' in _foundations until SaveFoundationDesign is called.
        If Not _foundations.TryGetValue(colKey, fd) Then
            fd = PilecapDesignData.CreateDefault(colKey)
        End If

        If _pilecapDetailForm Is Nothing OrElse Not _pilecapDetailForm.IsLoaded Then
            _pilecapDetailForm = New PilecapDetailForm(Me)
            _pilecapDetailForm.Show()
        ElseIf Not _pilecapDetailForm.IsVisible Then
            _pilecapDetailForm.Show()
        End If
        _pilecapDetailForm.Activate()
        ' LoadData runs on every call, so a reused detail form switches to the requested column.
        _pilecapDetailForm.LoadData(colKey, displayName, fd)
    End Sub

    ''' <summary>Xóa móng và đánh dấu ẩn.</summary>
    Public Sub DeleteFoundationDesign(colKey As String)
        ' The key is marked hidden and its design removed before the model is resent and saved, so
        ' both the 3D view and the file reflect the deletion.
        _hiddenFoundations.Add(colKey)
        _foundations.Remove(colKey)
        Send3DModel(False)
        SaveProjectNow()
        ' Update form danh sách
        If _pilecapListForm IsNot Nothing AndAlso _pilecapListForm.IsLoaded Then
            _pilecapListForm.RefreshDesignStatus(colKey)
        End If
        SetStatus("Đã xóa móng: " & colKey)
    End Sub

    ''' <summary>Lưu thiết kế móng.</summary>
    Public Sub SaveFoundationDesign(colKey As String, fd As PilecapDesignData)
        ' Saving a design clears any hidden mark, so a previously deleted foundation appears
        ' again. The given object is stored as is.
        _hiddenFoundations.Remove(colKey)
        _foundations(colKey) = fd
        Send3DModel(False)
        ' The highlight is sent after the model is resent, so it applies to the refreshed
        ' foundations.
        HighlightFoundation(colKey)
        SaveProjectNow()
        If _pilecapListForm IsNot Nothing AndAlso _pilecapListForm.IsLoaded Then
            _pilecapListForm.RefreshDesignStatus(colKey)
        End If
        SetStatus("Đã lưu thiết kế móng: " & colKey)
    End Sub

    ''' <summary>Copy thiết kế móng từ source sang nhiều targets.</summary>
    Public Sub ApplyFoundationDesign(sourceKey As String, targetKeys As List(Of String))
        Dim source As PilecapDesignData = Nothing
        ' An unknown source key makes the call do nothing; no targets change.
        If Not _foundations.TryGetValue(sourceKey, source) Then Return

        For Each tgtKey In targetKeys
            Dim fd As PilecapDesignData = Nothing
            ' Targets without a design start from a default. Existing target objects are changed
            ' in place by CopyDesignFrom, and every target is un-hidden.
            If Not _foundations.TryGetValue(tgtKey, fd) Then
                fd = PilecapDesignData.CreateDefault(tgtKey)
            End If
            fd.CopyDesignFrom(source)
            _hiddenFoundations.Remove(tgtKey)
            _foundations(tgtKey) = fd
        Next
        ' The model is resent and saved once after all targets are updated, not once per target.
        Send3DModel(False)
        SaveProjectNow()
        If _pilecapListForm IsNot Nothing AndAlso _pilecapListForm.IsLoaded Then
            For Each tgtKey In targetKeys
                _pilecapListForm.RefreshDesignStatus(tgtKey)
            Next
        End If
        ' The count reported is the length of the target list as passed in.
        SetStatus("Đã áp dụng thiết kế " & sourceKey & " cho " & targetKeys.Count & " móng.")
    End Sub

End Class
