' Edits the wall-shop settings in a WPF user control. The data comes from WallSettings.Current and
' from the material, door-type and component-type stores. NapTuSetting copies store items into
' local observable collections bound to four DataGrids, plus eleven fixed layer rows, so grid
' edits change only those copies. btnLuuCaiDat_Click writes everything back and saves it, then
' asks the wall and component tabs to reload. The shared CurrentInstance lets DongBoNeuMo push the
' typed scale, heights and two-layer-dim flag into the settings from outside the tab.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
''' <summary>
''' Tab "Cài đặt shop tường" trong PaletteSet.
''' </summary>

Public Class CaiDatShopTuongWPF
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Set when the control loads and never cleared here, so after the first load it keeps pointing
    ''' at that instance; DongBoNeuMo and other tabs reach the live textboxes through it.
    ''' </summary>
    Public Shared CurrentInstance As CaiDatShopTuongWPF

    ''' <summary>
    ''' Fresh copies of the store items, so grid edits stay local until the save button writes them
    ''' back through each store's Save.
    ''' </summary>
    Private _vatLieu As New ObservableCollection(Of Shop_Tuong.WallMaterial)()
    Private _loaiCua As New ObservableCollection(Of Shop_Tuong.DoorType)()
    Private _loaiCK As New ObservableCollection(Of Shop_Tuong.LoaiCauKien)()
    ''' <summary>
    ''' Fixed rows whose Key values must match the Select Case in btnLuuCaiDat_Click, or that row's
    ''' edits are silently dropped on save.
    ''' </summary>
    Private _layers As New ObservableCollection(Of LayerCfgRow)()
    ''' <summary>
    ''' True while NapTuSetting fills the controls, so the TextChanged handlers skip recalculating
    ''' on every programmatic text assignment.
    ''' </summary>
    Private _dangNap As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Registering the instance before loading means DongBoNeuMo works as soon as the tab has been
    ''' shown once.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        CurrentInstance = Me
        NapTuSetting()
    End Sub

    ''' <summary>Public — đồng bộ giá trị đang nhập trên tab (nếu đang mở) vào WallSettings và lưu.</summary>
    Public Shared Sub DongBoNeuMo()
        ' Any failure is swallowed, and nothing happens if the tab was never loaded. Only the
        ' scale, the three heights and Dim2Lop are synced; grids and layers are saved only by the
        ' save button.
        Try
            Dim t = CurrentInstance
            If t Is Nothing Then Exit Sub

            Dim s = Shop_Tuong.WallSettings.Current
            ' [P1-5] không norlazo giờ ghi tỷ lệ treo (< 1) vào setting — giữ lại giá trị lưu lần trước
            Dim v = Val(t.txtTyLe.Text)
            If v >= 1 Then s.TyLeBanVe = v
            ' Val reads the leading number with "." as the decimal point, so "12abc" gives 12 and
            ' an empty box gives 0, which is then stored as is.
            s.FloorBottomElev = Val(t.txtCaoDoChan.Text)
            s.FloorTopElev = Val(t.txtCaoDoTren.Text)
            s.BeamHeight = Val(t.txtCaoDam.Text)
            s.Dim2Lop = CBool(t.chkDim2Lop.IsChecked)
            s.Save()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every control from the persisted settings and stores, discarding any unsaved edits
    ''' in the grids.
    ''' </summary>
    Private Sub NapTuSetting()
        _dangNap = True
        Try
            Dim s = Shop_Tuong.WallSettings.Current

            ' --- Tỷ lệ → cao chữ
            txtTyLe.Text = s.TyLeBanVe.ToString(System.Globalization.CultureInfo.InvariantCulture)
            TinhLaiCaoChu()

            ' --- DataGrid VẬT LIỆU
            _vatLieu.Clear()
            ' Each item is copied field by field into a new WallMaterial, so editing a grid row
            ' never mutates the object held by MaterialStore.
            For Each k In Shop_Tuong.MaterialStore.Items
                _vatLieu.Add(New Shop_Tuong.WallMaterial() With {
                    .Name = k.Name, .Symbol = k.Symbol, .HatchPattern = k.HatchPattern, .HatchScale = k.HatchScale})
            Next
            dgVatLieu.ItemsSource = _vatLieu

            ' --- DataGrid LOẠI CỬA
            _loaiCua.Clear()
            For Each k In Shop_Tuong.DoorTypeStore.Items
                _loaiCua.Add(New Shop_Tuong.DoorType() With {.Name = k.Name, .Symbol = k.Symbol})
            Next
            dgLoaiCua.ItemsSource = _loaiCua

            ' --- DataGrid LOẠI CẤU KIỆN
            _loaiCK.Clear()
            For Each k In Shop_Tuong.LoaiCauKienStore.Items
                _loaiCK.Add(New Shop_Tuong.LoaiCauKien() With {
                    .Name = k.Name, .Symbol = k.Symbol, .Nhom = k.Nhom, .TinhChat = k.TinhChat, .DonVi = k.DonVi})
            Next
            dgLoaiCK.ItemsSource = _loaiCK

            ' --- Chiều cao
            txtCaoDoChan.Text = s.FloorBottomElev.ToString(System.Globalization.CultureInfo.InvariantCulture)
            txtCaoDoTren.Text = s.FloorTopElev.ToString(System.Globalization.CultureInfo.InvariantCulture)
            txtCaoDam.Text = s.BeamHeight.ToString(System.Globalization.CultureInfo.InvariantCulture)
            chkDim2Lop.IsChecked = s.Dim2Lop
            ' Runs while _dangNap is still True; TinhLaiChieuCao does not check that flag, so the
            ' preview is computed here and again after loading.
            TinhLaiChieuCao()

            ' --- DataGrid LAYERS
            _layers.Clear()
            ' Key is the save-time identifier; DoiTuong is the label shown in the grid; TenLayer
            ' and Mau hold the layer name and ACI color.
            _layers.Add(New LayerCfgRow() With {.Key = "Center", .DoiTuong = "Tim tường", .TenLayer = s.CenterLayer, .Mau = s.CenterColor})
            _layers.Add(New LayerCfgRow() With {.Key = "Wall", .DoiTuong = "Mép tường", .TenLayer = s.WallLayer, .Mau = s.WallColor})
            _layers.Add(New LayerCfgRow() With {.Key = "PlasterIn", .DoiTuong = "Trát trong", .TenLayer = s.PlasterInLayer, .Mau = s.PlasterInColor})
            _layers.Add(New LayerCfgRow() With {.Key = "PlasterOut", .DoiTuong = "Trát ngoài", .TenLayer = s.PlasterOutLayer, .Mau = s.PlasterOutColor})
            _layers.Add(New LayerCfgRow() With {.Key = "Fill", .DoiTuong = "Hatch nền", .TenLayer = s.FillLayer, .Mau = s.FillColor})
            _layers.Add(New LayerCfgRow() With {.Key = "Tag", .DoiTuong = "Ghi chú", .TenLayer = s.TagLayer, .Mau = s.TagColor})
            _layers.Add(New LayerCfgRow() With {.Key = "Door", .DoiTuong = "Cửa", .TenLayer = s.DoorLayer, .Mau = s.DoorColor})
            _layers.Add(New LayerCfgRow() With {.Key = "TagDoor", .DoiTuong = "Ghi chú cửa", .TenLayer = s.TagDoorLayer, .Mau = s.TagDoorColor})
            _layers.Add(New LayerCfgRow() With {.Key = "Column", .DoiTuong = "Cột", .TenLayer = s.ColumnLayer, .Mau = s.ColumnColor})
            _layers.Add(New LayerCfgRow() With {.Key = "Text", .DoiTuong = "Text", .TenLayer = s.TextLayer, .Mau = s.TextColor})
            _layers.Add(New LayerCfgRow() With {.Key = "Dim", .DoiTuong = "Dim", .TenLayer = s.DimLayer, .Mau = s.DimColor})
            dgLayer.ItemsSource = _layers
        Finally
            _dangNap = False
        End Try
        ' Recomputed once more after the flag is cleared and all height textboxes hold their
        ' loaded values.
        TinhLaiChieuCao()
    End Sub

    ' ══════════════ VẬT LIỆU ══════════════
    Private Sub btnThemVatLieu_Click(sender As Object, e As RoutedEventArgs)
        ' The default symbol numbers from the current row count, e.g. with 3 materials the new one
        ' gets "VL4"; the pattern defaults to ANSI31 at scale 20.
        Dim m As New Shop_Tuong.WallMaterial() With {
            .Name = "Vật liệu mới", .Symbol = "VL" & CStr(_vatLieu.Count + 1),
            .HatchPattern = "ANSI31", .HatchScale = 20}
        _vatLieu.Add(m)
        dgVatLieu.SelectedItem = m
        dgVatLieu.ScrollIntoView(m)
    End Sub

    Private Sub btnXoaVatLieu_Click(sender As Object, e As RoutedEventArgs)
        Dim m = TryCast(dgVatLieu.SelectedItem, Shop_Tuong.WallMaterial)
        If m Is Nothing Then
            MsgBox("Chọn một dòng vật liệu để xóa.", vbInformation) : Return
        End If
        ' At least one material must remain. The component-type delete below has no such minimum,
        ' so that list can be emptied.
        If _vatLieu.Count <= 1 Then
            MsgBox("Phải giữ lại ít nhất 1 vật liệu.", vbExclamation) : Return
        End If
        _vatLieu.Remove(m)
    End Sub

    ' ══════════════ LOẠI CẤU KIỆN ══════════════
    Private Sub btnThemLoaiCK_Click(sender As Object, e As RoutedEventArgs)
        Dim k As New Shop_Tuong.LoaiCauKien() With {
            .Name = "Loại cấu kiện mới", .Symbol = "CK" & CStr(_loaiCK.Count + 1),
            .Nhom = 3, .TinhChat = "PHU_M2", .DonVi = "m2"}
        _loaiCK.Add(k)
        dgLoaiCK.SelectedItem = k
        dgLoaiCK.ScrollIntoView(k)
    End Sub

    Private Sub btnXoaLoaiCK_Click(sender As Object, e As RoutedEventArgs)
        Dim k = TryCast(dgLoaiCK.SelectedItem, Shop_Tuong.LoaiCauKien)
        If k Is Nothing Then
            MsgBox("Chọn một dòng loại cấu kiện để xóa.", vbInformation) : Return
        End If
        _loaiCK.Remove(k)
    End Sub

    ' ══════════════ LOẠI CỬA ══════════════
    Private Sub btnThemLoaiCua_Click(sender As Object, e As RoutedEventArgs)
        Dim n As New Shop_Tuong.DoorType() With {
            .Name = "Loại cửa mới", .Symbol = "C" & CStr(_loaiCua.Count + 1)}
        _loaiCua.Add(n)
        dgLoaiCua.SelectedItem = n
        dgLoaiCua.ScrollIntoView(n)
    End Sub

    Private Sub btnXoaLoaiCua_Click(sender As Object, e As RoutedEventArgs)
        Dim n = TryCast(dgLoaiCua.SelectedItem, Shop_Tuong.DoorType)
        If n Is Nothing Then
            MsgBox("Chọn một dòng loại cửa để xóa.", vbInformation) : Return
        End If
        If _loaiCua.Count <= 1 Then
            MsgBox("Phải giữ lại ít nhất 1 loại cửa.", vbExclamation) : Return
        End If
        _loaiCua.Remove(n)
    End Sub

    ' ══════════════ CHIỀU CAO / TỶ LỆ ══════════════
    Private Sub txtTyLe_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Skipped during loading because NapTuSetting calls TinhLaiCaoChu itself right after
        ' setting the text.
        If _dangNap Then Exit Sub
        TinhLaiCaoChu()
    End Sub

    Private Sub TinhLaiCaoChu()
        ' Guards against TextChanged firing while the XAML is still being built, before the
        ' text-height block exists.
        If tbCaoChu Is Nothing Then Return
        Dim v = Val(txtTyLe.Text)
        ' Text height is 2.5 times the drawing scale, e.g. scale 100 gives 250. A scale below 1
        ' shows "?", matching the rule that such scales are never saved.
        tbCaoChu.Text = If(v >= 1, (2.5 * v).ToString("0.##"), "?")
    End Sub

    Private Sub btnChonMau_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        ' Each color button carries its LayerCfgRow in Tag, which is how the click knows which
        ' layer row to change.
        Dim row As LayerCfgRow = TryCast(btn.Tag, LayerCfgRow)
        If row Is Nothing Then Return
        Dim dlg As New Autodesk.AutoCAD.Windows.ColorDialog()
        dlg.IncludeByBlockByLayer = False
        Try
            ' Clamps the stored value into the ACI range 1..255 before preselecting it, e.g. 0
            ' becomes 1 and 300 becomes 255. Any failure leaves the dialog at its default color.
            dlg.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex( _
                Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(Math.Max(1, Math.Min(255, row.Mau))))
        Catch
        End Try
        If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return
        Dim cm = dlg.Color.ColorMethod
        ' Only index colors fit the Short ACI fields in WallSettings; true colors and color-book
        ' picks are rejected with a message.
        If cm = Autodesk.AutoCAD.Colors.ColorMethod.ByAci Then
            row.Mau = dlg.Color.ColorIndex
            ' Commits any open cell edit first so the Refresh does not clash with an editing row,
            ' then redraws the grid to show the new color.
            Call ThoatEditDataGrid(dgLayer)
            CType(dgLayer.Items, System.Windows.Data.CollectionView).Refresh()
        Else
            MsgBox("Chỉ hỗ trợ Index Color (chọn ở tab Index Color).", MsgBoxStyle.Information, Nothing)
        End If
    End Sub

    Private Sub btnChonHatch_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        Dim m As Shop_Tuong.WallMaterial = TryCast(btn.Tag, Shop_Tuong.WallMaterial)
        If m Is Nothing Then Return

        ' Opens the picker preset to the current pattern; the chosen name is written to the row
        ' only if the modal returns True.
        Dim dlg As New HatchPickerDialog(m.HatchPattern)
        If Autodesk.AutoCAD.ApplicationServices.Core.Application _
            .ShowModalWindow(dlg).GetValueOrDefault(False) Then
            m.HatchPattern = dlg.TenChon
            Call ThoatEditDataGrid(dgVatLieu)
            CType(dgVatLieu.Items, System.Windows.Data.CollectionView).Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Commit + thoát edit ô / dòng đang mở trong DataGrid; nếu commit lỗi thì hủy edit.
    ''' </summary>
    Private Sub ThoatEditDataGrid(dg As DataGrid)
        If dg Is Nothing Then Return
        Try
            ' Cell first, then row, so an open cell value reaches the item before the row edit
            ' ends. If either commit throws, both edit levels are cancelled and any exception from
            ' cancelling is ignored.
            dg.CommitEdit(DataGridEditingUnit.Cell, True)
            dg.CommitEdit(DataGridEditingUnit.Row, True)
        Catch
            Try
                dg.CancelEdit(DataGridEditingUnit.Cell)
                dg.CancelEdit(DataGridEditingUnit.Row)
            Catch
            End Try
        End Try
    End Sub

    Private Sub ChieuCao_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _dangNap Then Return
        TinhLaiChieuCao()
    End Sub

    ''' <summary>Public — cập nhật lại preview cao tường tính.</summary>
    Public Sub CapNhatPreviewChieuCao()
        TinhLaiChieuCao()
    End Sub

    Private Sub TinhLaiChieuCao()
        If tbCaoTinh Is Nothing Then Return
        Dim direct As Boolean = False
        Dim caoTT As Double = 0
        Dim inst = TuongWPF.CurrentInstance
        ' Prefers the live checkbox and textbox on the wall tab when it is open, so the preview
        ' follows unsaved input there; otherwise it uses the saved direct-height settings.
        If inst IsNot Nothing AndAlso inst.chkNhapTrucTiep IsNot Nothing Then
            direct = CBool(inst.chkNhapTrucTiep.IsChecked)
            caoTT = Val(inst.txtCaoTrucTiep.Text)
        Else
            Dim a = Shop_Tuong.WallSettings.Current
            direct = a.UseDirectHeight
            caoTT = a.DirectHeight
        End If

        Dim c As Double
        If direct Then
            c = caoTT
        Else
            ' Clear height is top elevation minus bottom elevation minus beam height, floored at
            ' 0, e.g. 3300 − 0 − 500 gives 2800, and a beam taller than the storey gives 0.
            c = Math.Max(0, Val(txtCaoDoTren.Text) - Val(txtCaoDoChan.Text) - Val(txtCaoDam.Text))
        End If
        tbCaoTinh.Text = c.ToString("0.##")
    End Sub

    ' ══════════════ LƯU ══════════════
    Private Sub btnLuuCaiDat_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' [P1-1] Commit ROW để lấy edit đang mở trong lưới — tránh mất giá trị vật liệu/layer.
            dgVatLieu.CommitEdit(DataGridEditingUnit.Row, True)
            dgLoaiCua.CommitEdit(DataGridEditingUnit.Row, True)
            dgLoaiCK.CommitEdit(DataGridEditingUnit.Row, True)
            dgLayer.CommitEdit(DataGridEditingUnit.Row, True)

            Dim s = Shop_Tuong.WallSettings.Current
            ' [P1-5] không lưu tỷ lệ treo (< 1)
            Dim v = Val(txtTyLe.Text)
            ' A scale below 1 leaves the previously saved value in place while the rest of the
            ' form is still saved.
            If v >= 1 Then s.TyLeBanVe = v

            ' New lists are built from the observable collections, so each store receives a
            ' snapshot rather than the collection bound to the grid.
            Shop_Tuong.MaterialStore.Save(New List(Of Shop_Tuong.WallMaterial)(_vatLieu))
            Shop_Tuong.DoorTypeStore.Save(New List(Of Shop_Tuong.DoorType)(_loaiCua))
            Shop_Tuong.LoaiCauKienStore.Save(New List(Of Shop_Tuong.LoaiCauKien)(_loaiCK))

            s.FloorBottomElev = Val(txtCaoDoChan.Text)
            s.FloorTopElev = Val(txtCaoDoTren.Text)
            s.BeamHeight = Val(txtCaoDam.Text)
            s.Dim2Lop = CBool(chkDim2Lop.IsChecked)

            ' Đưa mọi dòng trong _layers vào WallSettings trước khi Save
            For Each row In _layers
                Dim nm As String = row.TenLayer.Trim()
                ' A blank layer name skips the whole row, keeping both the previous name and the
                ' previous color for that key.
                If nm.Length = 0 Then Continue For
                ' The same 1..255 clamp as the color picker; e.g. a typed 0 is saved as 1.
                Dim ci As Short = CShort(Math.Max(1, Math.Min(255, row.Mau)))
                Select Case row.Key
                    Case "Center" : s.CenterLayer = nm : s.CenterColor = ci
                    Case "Wall" : s.WallLayer = nm : s.WallColor = ci
                    Case "PlasterIn" : s.PlasterInLayer = nm : s.PlasterInColor = ci
                    Case "PlasterOut" : s.PlasterOutLayer = nm : s.PlasterOutColor = ci
                    Case "Fill" : s.FillLayer = nm : s.FillColor = ci
                    Case "Tag" : s.TagLayer = nm : s.TagColor = ci
                    Case "Door" : s.DoorLayer = nm : s.DoorColor = ci
                    Case "TagDoor" : s.TagDoorLayer = nm : s.TagDoorColor = ci
                    Case "Column" : s.ColumnLayer = nm : s.ColumnColor = ci
                    Case "Text" : s.TextLayer = nm : s.TextColor = ci
                    Case "Dim" : s.DimLayer = nm : s.DimColor = ci
                End Select
            Next

            s.Save()
            ' Reloads the wall tab's materials and the component tab's types so they see the lists
            ' just saved; tabs not yet loaded are skipped.
            If TuongWPF.CurrentInstance IsNot Nothing Then TuongWPF.CurrentInstance.RefreshMaterials()
            If CauKienWPF.CurrentInstance IsNot Nothing Then CauKienWPF.CurrentInstance.NapLoai()
            MsgBox("Đã lưu cài đặt shop tường.", vbInformation)
        Catch ex As System.Exception
            MsgBox("Lỗi lưu cài đặt: " & ex.Message, vbExclamation)
        End Try
    End Sub

End Class
