' Handles the frame window's export and tool actions: drawing pilecap foundation plans into the
' active AutoCAD drawing, running quantity, ETABS and Revit exports, toggling draw modes in the
' WebView2 3D viewer, capturing viewer images, moving free-placed members and rebinding the axis
' grids. Both foundation exports follow the same sequence: ask for an origin point, lock the
' document, prepare the dimension style, open one transaction on the current space, draw each
' pilecap, then commit. They read shared window state (_grid, _members, _foundations,
' _hiddenFoundations, _pilecapListForm) without copying it. Image capture has two steps: the click
' handler stores _pendingSaveImagePath and asks the page to capture, and SaveBase64Image later
' writes the returned data URL to that path.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    ' ===== Shared data (passes reference - no copy) =====

    ' ══════ EXPORT: MẶT BẰNG MÓNG — yêu cầu đặt điểm ══════
    Public Sub ExportFoundationPlan(queue As List(Of PilecapQueueItem), sc As Double)
        ' Only queue items marked HasDesign that also have an entry in _foundations are drawn, and
        ' queue order sets their left-to-right order on the sheet.
        Dim designedItems = queue.Where(Function(q) q.HasDesign AndAlso _foundations.ContainsKey(q.ColKey)).ToList()
        If designedItems.Count = 0 Then
            MessageBox.Show("Chưa có móng nào được thiết kế.", "Thông báo",
                MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' With no active drawing this returns silently, before the pilecap list form is hidden, so
        ' nothing needs to be restored.
        If doc Is Nothing Then Return
        Dim ed = doc.Editor

        ' Ẩn pilecapListForm để không bị click ngoài ý muốn
        If _pilecapListForm IsNot Nothing AndAlso _pilecapListForm.IsVisible Then
            _pilecapListForm.Hide()
        End If

        ' The Finally block shows the list form again after success, a cancelled prompt or an
        ' error; the IsLoaded check keeps a form that was closed meanwhile from being shown again.
        Try
            Dim ppo As New PromptPointOptions(vbLf & "Chọn điểm gốc mặt bằng móng: ")
            Dim pr = ed.GetPoint(ppo)
            If pr.Status <> PromptStatus.OK Then Return
            Dim origin = pr.Value
            Dim db = doc.Database
            ' The gap between pilecaps scales with the drawing scale: sc = 100 gives 2000, and sc
            ' = 50 gives 1000.
            Dim gap As Double = 2000.0 * sc / 100.0

            ' The document lock is taken before the database is modified from this window, and it
            ' is held for the whole transaction.
            Using doc.LockDocument()
                mdl_setup_sxcad.Khoi_Tao_sxcad()
                ExportHelper.EnsureDimStyle(sc)
                Dim dimStyleId = ExportHelper.GetDimStyleId(db, sc)

                ' All pilecaps share one transaction, so an exception before Commit disposes it
                ' uncommitted and leaves none of them in the drawing.
                Using t = db.TransactionManager.StartTransaction()
                    Dim btr = TryCast(t.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim curX As Double = 0.0

                    For Each item In designedItems
                        Dim d = _foundations(item.ColKey)
                        ' Each pilecap is centred half its Lx past the running offset, all on the
                        ' origin's Y. With origin X = 0, sc = 100 and Lx values 3000 then 2000,
                        ' the centres fall at 1500 and 5000 + 1000 = 6000.
                        Dim pos = New Point3d(origin.X + curX + d.Lx / 2.0, origin.Y, 0)
                        ExportFoundationsModule.DrawOnePilecapWithXData(item.DisplayName, d, pos, sc, dimStyleId, t, btr)
                        curX += d.Lx + gap
                    Next

                    t.Commit()
                End Using
            End Using

            SetStatus($"Đã xuất {designedItems.Count} mặt bằng móng (tỷ lệ 1:{CInt(sc)}).")
        Catch ex As Exception
            MessageBox.Show("Lỗi xuất móng: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        Finally
            ' Hiện lại pilecapListForm sau khi xuất xong
            If _pilecapListForm IsNot Nothing AndAlso _pilecapListForm.IsLoaded Then
                _pilecapListForm.Show()
            End If
        End Try
    End Sub

    Private Sub btnExportFoundations_Click(sender As Object, e As RoutedEventArgs)
        Dim frmActive As New Active_main()
        ' License gate: if the check fails, the activation dialog is shown modally and nothing is
        ' exported.
        If Not frmActive.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmActive)
            Exit Sub
        End If

        ' Both the grid and the member set are needed to find columns, so a project must be open
        ' or created first.
        If _grid Is Nothing OrElse _members Is Nothing Then
            MessageBox.Show("Vui lòng mở hoặc tạo dự án trước.", "Chưa có dữ liệu", MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Collect cột lưới
        Dim allColumns As New List(Of KeyValuePair(Of String, Member))
        ' The first active column that produces a given key wins, and later columns with the same
        ' key are ignored.
        Dim addedKeys As New HashSet(Of String)

        For Each mem In _members.Members
            If Not mem.IsActive OrElse mem.Type <> MemberType.Column Then Continue For
            Dim key As String
            If mem.UseAbsolutePos Then
                ' A free-placed column is keyed by its position rounded with CInt, so PosX1 =
                ' 1234.6 and PosY1 = 500 give "OBL:1235_500", and two columns rounding to the same
                ' point share one key.
                key = $"OBL:{CInt(mem.PosX1)}_{CInt(mem.PosY1)}"
            Else
                If String.IsNullOrEmpty(mem.AxisIdStart) OrElse String.IsNullOrEmpty(mem.AxisIdEnd) Then Continue For
                ' A grid column is keyed as end axis, dash, start axis, so AxisIdEnd "A" with
                ' AxisIdStart "1" gives "A-1"; columns missing either id were skipped just above.
                key = $"{mem.AxisIdEnd}-{mem.AxisIdStart}"
            End If
            If Not addedKeys.Contains(key) Then
                addedKeys.Add(key)
                allColumns.Add(New KeyValuePair(Of String, Member)(key, mem))
            End If
        Next

        If allColumns.Count = 0 Then
            MessageBox.Show("Không tìm thấy cột lưới nào trong dự án.", "Thông báo",
                MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Lấy tỉ lệ
        Dim sc = CDblSafe(txt_Scale.Text, 50)
        ' A scale that is zero or negative falls back to 50, the same default CDblSafe is given
        ' for unreadable text.
        If sc <= 0 Then sc = 50

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim ed = doc.Editor

        ' Ẩn form khung trước khi yêu cầu CAD điểm gốc
        Hide()

        Try
            ' Yêu cầu người dùng click điểm gốc trong CAD
            Dim ppo As New PromptPointOptions(vbLf & "Chọn điểm gốc mặt bằng móng: ")
            Dim pr = ed.GetPoint(ppo)
            ' Cancelling the point prompt shows the frame window again and draws nothing.
            If pr.Status <> PromptStatus.OK Then
                Show()
                Return
            End If
            Dim origin = pr.Value

            Using doc.LockDocument()
                mdl_setup_sxcad.Khoi_Tao_sxcad()

                ' Ensure DimStyle exists
                ExportHelper.EnsureDimStyle(sc)
                Dim dimStyleId = ExportHelper.GetDimStyleId(doc.Database, sc)

                ' The grid axes and every pilecap are drawn in this single transaction, so a
                ' failure leaves neither in the drawing.
                Using tr = doc.Database.TransactionManager.StartTransaction()
                    Dim btr = TryCast(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    ' Vẽ lưới trục trước
                    ExportGridLinesModule.DrawGridAxes(_grid, origin, sc, tr, btr, doc.Database)

                    ' Vẽ từng móng - sử dụng database chung
                    Dim oblSeq As Integer = 0  ' OBL = oblique indexing (không theo trục)
                    For Each colEntry In allColumns
                        Dim key = colEntry.Key
                        Dim col = colEntry.Value

                        ' Bỏ qua cột bị ẩn
                        If _hiddenFoundations.Contains(key) Then Continue For

                        ' Lấy dữ liệu móng
                        Dim d As PilecapDesignData = Nothing
                        ' A column with no stored design gets a default design for its key, and
                        ' that default is not written back to _foundations.
                        If Not _foundations.TryGetValue(key, d) Then
                            d = PilecapDesignData.CreateDefault(key)
                            If d.Columns.Count > 0 Then
                                ' The column size comes from an active member whose AxisIdEnd
                                ' matches the first Z axis and whose AxisIdStart equals the key,
                                ' or else from the collected column. Cx takes H and Cy takes B,
                                ' both rounded by CInt; without Z axes the match id is the empty
                                ' string.
                                Dim axZId = If(_grid.AxesZ.Count > 0, _grid.AxesZ(0).Id, "")
                                Dim linked = _members.Members.FirstOrDefault(
                                    Function(m) m.IsActive AndAlso m.AxisIdEnd = axZId AndAlso m.AxisIdStart = key)
                                Dim srcCol = If(linked, col)
                                d.Columns(0).Cx = CInt(srcCol.H)
                                d.Columns(0).Cy = CInt(srcCol.B)
                            End If
                        End If

                        ' Tính vị trí trên CAD
                        Dim found = GetFoundationPos(col, _grid, origin)
                        ' Nothing means the grid has no X or Y axis with the column's id.
                        If Not found.HasValue Then Continue For ' Bỏ qua nếu không có trục giao
                        Dim pos = found.Value

                        ' Tên hiển thị: dùng _pilecapListForm nếu có, không thì fallback theo key
                        ' OBL: dùng sequential naming thay vì key
                        If key.StartsWith("OBL:") Then oblSeq += 1
                        ' oblSeq is increased only for OBL keys that reach this point, after the
                        ' hidden and unlocated skips, so the first drawn oblique pilecap gets 1
                        ' and falls back to "MC-01".
                        Dim displayName As String = GetFoundationDisplayName(key, oblSeq)

                        ' Vẽ
                        ExportFoundationsModule.DrawOnePilecapWithXData(displayName, d, pos, sc, dimStyleId, tr, btr)
                    Next

                    ' Commit happens only after every column has been processed.
                    tr.Commit()
                End Using
            End Using

            SetStatus($"Đã xuất {allColumns.Count} mặt bằng móng (tỷ lệ 1:{CInt(sc)}).")

            ' KHÔNG show lại pilecapListForm - chỉ đóng form khung
            Close()
        Catch ex As Exception
            ' On any error the frame window is shown again before the message, and the uncommitted
            ' transaction has already been disposed by its Using block.
            Show()
            MessageBox.Show("Lỗi xuất mặt bằng móng: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ' ─────────────────────────────────────────────────────────────────
    ' Helper: get foundation display name - uses pilecapListForm data first,
    ' fallback derived from colKey. For OBL: keys, accept oblique sequence number.
    ' ─────────────────────────────────────────────────────────────────
    Private Function GetFoundationDisplayName(colKey As String, Optional oblSeq As Integer = 0) As String
        ' A name set in the loaded pilecap list form takes priority, matched by ColKey; a hidden
        ' form still counts as loaded.
        If _pilecapListForm IsNot Nothing AndAlso _pilecapListForm.IsLoaded Then
            Dim item = _pilecapListForm.GetQueue().FirstOrDefault(Function(q) q.ColKey = colKey)
            If item IsNot Nothing Then Return item.DisplayName
        End If
        ' Fallback: derive name
        If colKey.StartsWith("OBL:") Then
            ' Oblique names use the sequence number padded to two digits: 3 gives "MC-03" and 12
            ' gives "MC-12".
            Return "MC-" & oblSeq.ToString("00")
        End If
        ' Axis keys drop their dash, so "A-1" gives "MC-A1".
        Return "MC-" & colKey.Replace("-", "")
    End Function

    ' ─────────────────────────────────────────────────────────────────
    ' Helper: calculate foundation center position in AutoCAD coordinates
    ' ─────────────────────────────────────────────────────────────────
    Private Shared Function GetFoundationPos(mem As Member, grid As GridSystem, origin As Point3d) As Point3d?
        ' A free-placed column uses its own coordinates, converted with ToAcadObl when the grid
        ' has GridLines and with ToAcad when it does not.
        If mem.UseAbsolutePos Then
            Return If(grid.GridLines.Count > 0,
                ExportHelper.ToAcadObl(mem.PosX1, mem.PosY1, origin),
                ExportHelper.ToAcad(mem.PosX1, mem.PosY1, origin))
        End If

        ' AxisIdEnd is looked up among the X axes and AxisIdStart among the Y axes, in the same
        ' order used to build the column key.
        Dim xAxis = grid.AxesX.FirstOrDefault(Function(ax) ax.Id = mem.AxisIdEnd)
        Dim yAxis = grid.AxesY.FirstOrDefault(Function(ax) ax.Id = mem.AxisIdStart)

        If xAxis Is Nothing OrElse yAxis Is Nothing Then
            Return Nothing
        End If

        ' The Y axis coordinate is passed first and the X axis coordinate second.
        Return ExportHelper.ToAcad(yAxis.Coordinate, xAxis.Coordinate, origin)
    End Function


    ''' <summary>
    ''' One beam steel form is reused. A new one is created only if none exists or the previous one
    ''' is no longer loaded, and it gets this window's grid, members, steel beams and draw config by
    ''' reference.
    ''' </summary>
    Private Sub ShowBeamSteelForm(beamKey As String)
        ' Tạo form chính hoặc activate form đã mở
        If _beamSteelForm Is Nothing OrElse Not _beamSteelForm.IsLoaded Then
            _beamSteelForm = New BeamSteelMainForm()
            ' Share shared data from this window with the popup window (passes reference - no copy)
            _beamSteelForm.Initialize(_grid, _members, _steelBeams, _beamDrawConfig, Me)
            _beamSteelForm.Show()
        Else
            _beamSteelForm.Activate()
        End If

        ' Chọn dầm tương ứng trong form
        If Not String.IsNullOrEmpty(beamKey) Then
            _beamSteelForm.SelectBeam(beamKey)
        End If
    End Sub

    ''' <summary>
    ''' Story beams are keyed "axis|story", so "B" and "T2" give "B|T2". Without those values the
    ''' member id gives "OBL:" plus the id, and with nothing the result is "" and no beam is
    ''' selected.
    ''' </summary>
    Private Shared Function DeriveBeamKey(memberId As String, axisIdPerp As String, storyId As String) As String
        If Not String.IsNullOrEmpty(axisIdPerp) AndAlso Not String.IsNullOrEmpty(storyId) Then
            Return axisIdPerp & "|" & storyId
        ElseIf Not String.IsNullOrEmpty(memberId) Then
            Return "OBL:" & memberId
        Else
            Return ""
        End If
    End Function

    ' ─────────────────────────────────────────────────────────────────
    ' Draw-mode toggle button handlers
    ' ─────────────────────────────────────────────────────────────────

    Private Sub btn_AddBeam_Click(sender As Object, e As RoutedEventArgs)
        If Not _webReady Then SetStatus("3D viewer chưa sẵn sàng") : Exit Sub
        ' The button's Tag holds the toggle state: clicking the active button clears the draw
        ' mode, and clicking it otherwise switches the mode to beam, which also turns the column
        ' button off.
        If btn_AddBeam.Tag?.ToString() = "active" Then
            SetDrawModeButtonState("")
            SendDrawModeToJS("")
        Else
            SetDrawModeButtonState("beam")
            SendDrawModeToJS("beam")
        End If
    End Sub

    Private Sub btn_AddCol_Click(sender As Object, e As RoutedEventArgs)
        If Not _webReady Then SetStatus("3D viewer chưa sẵn sàng") : Exit Sub
        If btn_AddCol.Tag?.ToString() = "active" Then
            SetDrawModeButtonState("")
            SendDrawModeToJS("")
        Else
            SetDrawModeButtonState("column")
            SendDrawModeToJS("column")
        End If
    End Sub

    ''' <summary>
    ''' At most one of the two buttons is active at a time, and an empty mode clears both their
    ''' highlight and their Tag.
    ''' </summary>
    Private Sub SetDrawModeButtonState(mode As String)
        Dim activeBg As New SolidColorBrush(Color.FromRgb(0, 140, 70)) ' green
        btn_AddBeam.Background = If(mode = "beam", activeBg, Brushes.Transparent)
        btn_AddCol.Background = If(mode = "column", activeBg, Brushes.Transparent)
        btn_AddBeam.Tag = If(mode = "beam", "active", "")
        btn_AddCol.Tag = If(mode = "column", "active", "")
    End Sub

    Private Sub SendDrawModeToJS(mode As String)
        If Not _webReady Then Exit Sub
        ' The page receives a JSON string such as {"action":"setDrawMode","mode":"column"}; an
        ' empty mode string is sent to clear the mode.
        Dim msg = JsonConvert.SerializeObject(New With {.action = "setDrawMode", .mode = mode})
        webView3D.CoreWebView2.PostWebMessageAsString(msg)
    End Sub

    Private Sub ShowMoveFreehandMemberDialog(memberId As String)
        If String.IsNullOrEmpty(memberId) Then Return
        Dim m = _members.Members.FirstOrDefault(Function(x) x.Id = memberId)
        ' Only members placed by absolute position can be moved here, and unknown ids are ignored.
        If m Is Nothing OrElse Not m.UseAbsolutePos Then Return

        Dim isCol = (m.Type = MemberType.Column)
        ' Labels and values are paired by index, so the first label "Y (mm):" shows PosX1 and the
        ' second "X (mm):" shows PosY1, with PosX2 and PosY2 added for beams.
        Dim labels = If(isCol,
            {"Y (mm):", "X (mm):"},
            {"Y1 (mm):", "X1 (mm):", "Y2 (mm):", "X2 (mm):"})
        Dim vals = If(isCol,
            {m.PosX1, m.PosY1},
            {m.PosX1, m.PosY1, m.PosX2, m.PosY2})

        Dim newVals = ShowEditCoordDialog("Di chuyển " & If(isCol, "cột", "dầm") & ": " & m.Name, labels, vals)
        ' Nothing changes if the dialog was cancelled or any field failed to parse.
        If newVals Is Nothing Then Return
        ' The undo snapshot is pushed before any coordinate is changed, so undo returns to the old
        ' position.
        PushUndo()
        m.PosX1 = newVals(0)
        m.PosY1 = newVals(1)
        If Not isCol Then
            m.PosX2 = newVals(2)
            m.PosY2 = newVals(3)
        End If
        ' Members are regenerated from the new coordinates before the 3D model is sent again.
        AutoGenerateMembers()
        Send3DModel(False)
        SetStatus("✓ Đã cập nhật vị trí: " & m.Name)
    End Sub

    ''' <summary>
    ''' Builds a modal coordinate dialog with one row per label. It returns an array as long as
    ''' labels, or Nothing when the dialog is cancelled or any field fails to parse. Values must
    ''' have at least as many entries as labels.
    ''' </summary>
    Private Function ShowEditCoordDialog(title As String, labels() As String, values() As Double) As Double()
        Dim win As New Window()
        win.Title = title
        win.Width = 300
        win.SizeToContent = SizeToContent.Height
        win.ResizeMode = ResizeMode.NoResize
        win.WindowStartupLocation = WindowStartupLocation.CenterOwner
        win.Owner = Me

        Dim stack As New StackPanel() With {.Margin = New Thickness(12)}
        Dim textBoxes(labels.Length - 1) As TextBox

        For i = 0 To labels.Length - 1
            Dim row As New StackPanel() With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(0, 3, 0, 3)}
            row.Children.Add(New TextBlock() With {.Text = labels(i), .Width = 75, .VerticalAlignment = VerticalAlignment.Center})
            ' Values are shown rounded with Math.Round, so 1234.6 shows as 1235, and an unedited
            ' field returns the rounded number rather than the original.
            textBoxes(i) = New TextBox() With {.Text = CStr(Math.Round(values(i))), .Width = 140}
            row.Children.Add(textBoxes(i))
            stack.Children.Add(row)
        Next

        Dim btnRow As New StackPanel() With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(0, 10, 0, 0)}
        ' The OK handler captures this flag, so closing with Cancel, Esc or the title bar leaves
        ' it False.
        Dim confirmed = False
        Dim btnOK As New Button() With {.Content = "OK", .Width = 72, .Margin = New Thickness(0, 0, 8, 0), .IsDefault = True}
        Dim btnCancel As New Button() With {.Content = "Hủy", .Width = 72, .IsCancel = True}
        AddHandler btnOK.Click, Sub()
                                    confirmed = True
                                    win.Close()
                                End Sub
        AddHandler btnCancel.Click, Sub() win.Close()
        btnRow.Children.Add(btnOK)
        btnRow.Children.Add(btnCancel)
        stack.Children.Add(btnRow)
        win.Content = stack

        win.ShowDialog()

        If Not confirmed Then Return Nothing
        Dim result(labels.Length - 1) As Double
        For i = 0 To labels.Length - 1
            ' Double.TryParse uses the current culture, and one unreadable field discards all
            ' entries.
            If Not Double.TryParse(textBoxes(i).Text, result(i)) Then Return Nothing
        Next
        Return result
    End Function

    Private Sub btnExportQty_Click(sender As Object, e As RoutedEventArgs)
        Dim frmActive As New Active_main()
        If Not frmActive.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmActive)
            Exit Sub
        End If

        ' Tính và hiển thị thống kê khối lượng
        KL_Main_3D.TinhVaHienThi(_grid, _members, _slabCells, _foundations)
    End Sub

    ' ══════ ETABS ══════
    Private Sub btnLaunchEtabs_Click(sender As Object, e As RoutedEventArgs)
        ' A status line is set only when a connection object comes back; exceptions are shown as
        ' an error message.
        Try
            ' Kết nối với ETABS (hiện có)
            Dim myETABSObject As ETABSv1.cOAPI = ETABS.EtabsConnectionService.GetConnection(False)

            ' Nếu thành công, ghi nhận thông báo
            If myETABSObject IsNot Nothing Then
                SetStatus("Kết nối ETABS thành công")
            End If
        Catch ex As Exception
            MessageBox.Show("Lỗi khi mở ETABS: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnExportEtabs_Click(sender As Object, e As RoutedEventArgs)
        Dim frmActive As New Active_main()
        If Not frmActive.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmActive)
            Exit Sub
        End If

        ' Export requires at least one story (Z axis), and the check sits inside the Try, so any
        ' exception it raises is reported in the error message.
        Try
            ' Chốt kiểm tra dữ liệu tối thiểu (phải có ít nhất 1 tầng)
            If _grid.AxesZ.Count = 0 Then
                SetStatus("Chưa có tầng nào để xuất")
                Exit Sub
            End If
            ExportEtabsModule.ExportToEtabs(_grid, _members, _slabCells)
        Catch ex As Exception
            MessageBox.Show("Lỗi xuất ETABS: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnExportRevit_Click(sender As Object, e As RoutedEventArgs)
        Dim frmActive As New Active_main()
        If Not frmActive.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmActive)
            Exit Sub
        End If

        Try
            ' Chốt kiểm tra dữ liệu tối thiểu
            If _grid.AxesZ.Count = 0 Then
                SetStatus("Chưa có tầng nào để xuất")
                Exit Sub
            End If
            ExportRevitModule.ExportToRevit(_grid, _members, _slabCells)
        Catch ex As Exception
            MessageBox.Show("Lỗi xuất Revit: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub btnCaptureImage_Click(sender As Object, e As RoutedEventArgs)
        If Not _webReady Then SetStatus("3D viewer chưa sẵn sàng") : Exit Sub
        Dim dlg As New CaptureImageDialog()
        dlg.Owner = Me
        If dlg.ShowDialog() <> True Then Exit Sub

        ' Hiển thị SaveFileDialog để user chọn nơi lưu file
        Dim sfd As New Microsoft.Win32.SaveFileDialog()
        sfd.Title = "Lưu ảnh 3D"
        ' Only "jpeg" gives a JPG file; any other selected format falls back to PNG.
        If dlg.SelectedFormat = "jpeg" Then
            sfd.Filter = "JPEG Image (*.jpg)|*.jpg"
            sfd.FileName = "KHUNG_BTCT_3D.jpg"
        Else
            sfd.Filter = "PNG Image (*.png)|*.png"
            sfd.FileName = "KHUNG_BTCT_3D.png"
        End If
        If sfd.ShowDialog() <> True Then Exit Sub

        ' Lưu đường dẫn để CoreWebView2_WebMessageReceived xử lý
        _pendingSaveImagePath = sfd.FileName

        ' Gọi JavaScript để chụp ảnh với các tham số
        Dim bgColor = dlg.SelectedBackground
        Dim scale = dlg.SelectedScale
        Dim fmt = dlg.SelectedFormat
        SetStatus("Đang chụp ảnh...")
        ' The script call puts the background and format in quotes and the scale as a bare number,
        ' for example captureImage('#ffffff', 2, 'png'). The call does not wait for the result,
        ' which arrives later as a web message.
        webView3D.CoreWebView2.ExecuteScriptAsync(
            $"captureImage('{bgColor}', {scale}, '{fmt}')")
    End Sub

    Private Sub SaveBase64Image(dataUrl As String, filePath As String)
        Try
            ' Parse data URL format: "data:image/png;base64,..." hoặc "data:image/jpeg;base64,..."
            Dim commaIndex As Integer = dataUrl.IndexOf(","c)
            ' Without a comma there is no data URL header to strip, and the thrown exception is
            ' reported by the Catch below.
            If commaIndex < 0 Then Throw New Exception("Dữ liệu ảnh không hợp lệ")

            ' Only the text after the first comma is decoded; invalid base64 makes
            ' FromBase64String throw, and a write failure is reported the same way.
            Dim base64Data As String = dataUrl.Substring(commaIndex + 1)
            Dim imageBytes As Byte() = Convert.FromBase64String(base64Data)
            System.IO.File.WriteAllBytes(filePath, imageBytes)

            SetStatus($"✓ Đã lưu ảnh: {System.IO.Path.GetFileName(filePath)}")
            MessageBox.Show($"Đã lưu ảnh thành công!{vbCrLf}{filePath}", "Xuất ảnh 3D",
                MessageBoxButton.OK, MessageBoxImage.Information)
        Catch ex As Exception
            MessageBox.Show("Lỗi lưu ảnh: " & ex.Message, "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the X, Y and Z axis grids in that order.
    ''' </summary>
    Private Sub RefreshAllGrids()
        RefreshAxisXGrid()
        RefreshAxisYGrid()
        RefreshAxisZGrid()
    End Sub

    Private Sub RefreshAxisXGrid()
        ' Clearing ItemsSource first forces the DataGrid to rebind even when _grid.AxesX is the
        ' same collection instance it already shows; assigning the same reference again would not
        ' refresh it.
        dgX.ItemsSource = Nothing
        dgX.ItemsSource = _grid.AxesX
    End Sub

    Private Sub RefreshAxisYGrid()
        dgY.ItemsSource = Nothing
        dgY.ItemsSource = _grid.AxesY
    End Sub

    Private Sub RefreshAxisZGrid()
        dgZ.ItemsSource = Nothing
        dgZ.ItemsSource = _grid.AxesZ
    End Sub


End Class
