' A WPF user control for the wall tab of a palette, with each button handler either queueing an
' AutoCAD command on the active document or working on the form itself. On load it binds the
' material list, then copies WallSettings.Current into the controls. GomVeSetting copies them back
' before settings are saved or a wall command is sent. LoadWallToUI enters an edit mode that
' remembers a wall's ObjectId and enables the update button, which rewrites that wall through
' WallEngine under a document lock. The shared CurrentInstance lets DongBoNeuMo reach the live
' control, and _dangNap keeps programmatic text changes from refreshing the settings-tab preview.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports vallavan.Shop_Tuong
Imports vallavan.Mat_Bang_Dam

''' <summary>
''' Tab "Tường". Chỉ chứa phần tạo/chỉnh sửa tường.
''' </summary>
Public Class TuongWPF

    ''' <summary>
    ''' Set in UserControl_Loaded so shared code such as DongBoNeuMo can reach the live tab; it
    ''' stays Nothing until the control has loaded once.
    ''' </summary>
    Public Shared CurrentInstance As TuongWPF

    ' Chế độ sửa tường.
    Private _editingId As ObjectId = ObjectId.Null
    ''' <summary>
    ''' True while values are pushed into the controls; txtCaoTrucTiep_TextChanged checks it so
    ''' those writes do not trigger a preview refresh in the settings tab.
    ''' </summary>
    Private _dangNap As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    ' =====================================================================
    ' KHỞI TẠO / DÙNG CHUNG
    ' =====================================================================
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' RefreshMaterials runs before LoadTuSetting so the combo already holds the material list
        ' when the saved symbol is selected by index.
        CurrentInstance = Me
        RefreshMaterials()
        LoadTuSetting()

    End Sub

    ''' <summary>
    ''' The appended carriage return makes the string run as a command; it is queued on the active
    ''' document, not echoed, and skipped when no document is open.
    ''' </summary>
    Private Sub SendCommand(cmd As String)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then doc.SendStringToExecute(cmd & vbCr, True, False, False)
    End Sub

    ''' <summary>
    ''' Rebinds the material combo while keeping the user's choice by symbol; if that symbol is gone
    ''' or nothing was chosen, the first item is selected, and an empty store leaves no selection.
    ''' </summary>
    Public Sub RefreshMaterials()
        Dim selectedSymbol As String = Nothing
        Dim current = TryCast(cboVatLieu.SelectedItem, WallMaterial)
        If current IsNot Nothing Then selectedSymbol = current.Symbol

        ' Clearing ItemsSource first makes the combo re-read the list even when the same
        ' collection is assigned again.
        cboVatLieu.ItemsSource = Nothing
        cboVatLieu.ItemsSource = MaterialStore.Items
        cboVatLieu.DisplayMemberPath = "Name"

        If selectedSymbol IsNot Nothing Then ChonVatLieu(selectedSymbol)
        If cboVatLieu.SelectedIndex < 0 AndAlso MaterialStore.Items.Count > 0 Then
            cboVatLieu.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The combo is bound to MaterialStore.Items, so store index i is combo index i; the match
    ''' ignores case, and no match leaves the selection unchanged.
    ''' </summary>
    Private Sub ChonVatLieu(symbol As String)
        For i As Integer = 0 To MaterialStore.Items.Count - 1
            If String.Equals(MaterialStore.Items(i).Symbol, symbol, StringComparison.OrdinalIgnoreCase) Then
                cboVatLieu.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ' =====================================================================
    ' LOAD / SAVE SETTING (WallSettings)
    ' =====================================================================

    Private Sub LoadTuSetting()
        _dangNap = True
        Dim s = WallSettings.Current

        txtTenTuong.Text = s.WallName

        ' An unknown symbol keeps the selection RefreshMaterials made, usually the first material.
        ChonVatLieu(s.MaterialSymbol)
        txtWidth.Text = s.WallWidth.ToString(CultureInfo.InvariantCulture)
        ' Maps the stored name to a combo index, e.g. "PhaiMep" gives 2 and any unknown text gives
        ' 0.
        cboJust.SelectedIndex = JustToIndex(s.Justification)
        chkFill.IsChecked = s.DrawFill

        chkNhapTrucTiep.IsChecked = s.UseDirectHeight
        txtCaoTrucTiep.Text = s.DirectHeight.ToString(CultureInfo.InvariantCulture)
        ' The height box is enabled only when direct height is on, matching
        ' chkNhapTrucTiep_Changed.
        txtCaoTrucTiep.IsEnabled = s.UseDirectHeight

        ' Trát 4 mặt.
        NapTratSide(s.PlasterLeftSide, cboTratTrai, txtTratTraiDay, chkTratTraiHet, txtTratTraiCao)
        NapTratSide(s.PlasterRightSide, cboTratPhai, txtTratPhaiDay, chkTratPhaiHet, txtTratPhaiCao)
        NapTratSide(s.PlasterTopSide, cboTratTren, txtTratTrenDay, chkTratTrenHet, txtTratTrenCao)
        NapTratSide(s.PlasterBottomSide, cboTratDuoi, txtTratDuoiDay, chkTratDuoiHet, txtTratDuoiCao)

        _dangNap = False
    End Sub
    ''' <summary>
    ''' Lưu UI của Tab Tường vào WallSettings rồi lưu file — gọi khi đóng palette để giữ cấu hình.
    ''' </summary>
    Public Shared Sub DongBoNeuMo()
        ' Errors while gathering or saving are swallowed so the settings tab below is still
        ' synced.
        Try
            If CurrentInstance IsNot Nothing Then
                CurrentInstance.GomVeSetting()
                WallSettings.Current.Save()
            End If
        Catch
        End Try
        ' Runs even when this tab was never loaded and CurrentInstance is Nothing.
        CaiDatShopTuongWPF.DongBoNeuMo()
    End Sub

    ''' <summary>
    ''' Leaves edit mode; disabling the button keeps btnCapNhatTuong_Click from running without a
    ''' target.
    ''' </summary>
    Public Sub HuyDangSua()
        _editingId = ObjectId.Null
        tbDangSua.Text = ""
        btnCapNhatTuong.IsEnabled = False
    End Sub

    ''' <summary>
    ''' Reverse of LoadTuSetting. A blank name, or a width or height that is not positive, keeps the
    ''' previous value. Val reads the leading number with '.' as decimal, so "200mm" gives 200 and
    ''' "abc" gives 0, which leaves the width unchanged.
    ''' </summary>
    Public Sub GomVeSetting()
        Dim s = WallSettings.Current

        ' Tên tường.
        If txtTenTuong.Text.Trim().Length > 0 Then s.WallName = txtTenTuong.Text.Trim()
        ' Vật liệu & dày.
        Dim material = TryCast(cboVatLieu.SelectedItem, WallMaterial)
        If material IsNot Nothing Then s.MaterialSymbol = material.Symbol
        Dim rộng = Val(txtWidth.Text)
        If rộng > 0 Then s.WallWidth = rộng

        ' A combo with no selection (-1) maps to "Tim".
        s.Justification = IndexToJust(cboJust.SelectedIndex)
        s.DrawFill = chkFill.IsChecked.GetValueOrDefault()

        ' Chiều cao nhập trực tiếp.
        s.UseDirectHeight = chkNhapTrucTiep.IsChecked.GetValueOrDefault()
        ' The typed height is kept even when direct height is unchecked, as long as it is
        ' positive.
        Dim cao = Val(txtCaoTrucTiep.Text)
        If cao > 0 Then s.DirectHeight = cao

        ' Trát 4 mặt.
        s.PlasterLeftSide = GomTratSide(cboTratTrai, txtTratTraiDay, chkTratTraiHet, txtTratTraiCao)
        s.PlasterRightSide = GomTratSide(cboTratPhai, txtTratPhaiDay, chkTratPhaiHet, txtTratPhaiCao)
        s.PlasterTopSide = GomTratSide(cboTratTren, txtTratTrenDay, chkTratTrenHet, txtTratTrenCao)
        s.PlasterBottomSide = GomTratSide(cboTratDuoi, txtTratDuoiDay, chkTratDuoiHet, txtTratDuoiCao)
    End Sub

    ' ===== Trát 4 mặt — helper nạp/gộp =====

    Private Sub NapTratSide(side As PlasterSide, cbo As ComboBox, tbDay As TextBox,
                            chkHet As CheckBox, tbCao As TextBox)
        ' The mode text maps to combo indexes 0 to 2 through ModeToIndex.
        cbo.SelectedIndex = ModeToIndex(side.Mode)
        tbDay.Text = side.Thickness.ToString(CultureInfo.InvariantCulture)
        chkHet.IsChecked = side.FullHeight
        ' A height of 0 is shown as a blank box; GomTratSide reads a blank back as 0.
        tbCao.Text = If(side.Height > 0, side.Height.ToString(CultureInfo.InvariantCulture), "")
        ' The height box is usable only when plastering does not cover the full height.
        tbCao.IsEnabled = Not side.FullHeight
    End Sub

    Private Function GomTratSide(cbo As ComboBox, tbDay As TextBox,
                                 chkHet As CheckBox, tbCao As TextBox) As PlasterSide
        ' Negative thickness and height are clamped to 0, and a checkbox with no value counts as
        ' full height.
        Return New PlasterSide With {
            .Mode = IndexToMode(cbo.SelectedIndex),
            .Thickness = Math.Max(0, Val(tbDay.Text)),
            .FullHeight = chkHet.IsChecked.GetValueOrDefault(True),
            .Height = Math.Max(0, Val(tbCao.Text))
        }
    End Function

    ''' <summary>
    ''' The null check covers the handler firing before the text box exists.
    ''' </summary>
    Private Sub chkTratTraiHet_Changed(sender As Object, e As RoutedEventArgs)
        If txtTratTraiCao IsNot Nothing Then txtTratTraiCao.IsEnabled = Not chkTratTraiHet.IsChecked.GetValueOrDefault(True)
    End Sub
    Private Sub chkTratPhaiHet_Changed(sender As Object, e As RoutedEventArgs)
        If txtTratPhaiCao IsNot Nothing Then txtTratPhaiCao.IsEnabled = Not chkTratPhaiHet.IsChecked.GetValueOrDefault(True)
    End Sub
    Private Sub chkTratTrenHet_Changed(sender As Object, e As RoutedEventArgs)
        If txtTratTrenCao IsNot Nothing Then txtTratTrenCao.IsEnabled = Not chkTratTrenHet.IsChecked.GetValueOrDefault(True)
    End Sub
    Private Sub chkTratDuoiHet_Changed(sender As Object, e As RoutedEventArgs)
        If txtTratDuoiCao IsNot Nothing Then txtTratDuoiCao.IsEnabled = Not chkTratDuoiHet.IsChecked.GetValueOrDefault(True)
    End Sub
    Private Sub chkNhapTrucTiep_Changed(sender As Object, e As RoutedEventArgs)
        ' Unlike the height text handler, this one ignores _dangNap, so a checkbox change made
        ' while loading still refreshes the preview.
        If txtCaoTrucTiep Is Nothing Then Exit Sub
        txtCaoTrucTiep.IsEnabled = chkNhapTrucTiep.IsChecked.GetValueOrDefault()
        ' Cập nhật preview vì có thể cao mới
        CapNhatPreviewCaiDat()
    End Sub

    Private Sub txtCaoTrucTiep_TextChanged(sender As Object, e As TextChangedEventArgs)
        If _dangNap Then Exit Sub
        ' Cập nhật preview vì có thể cao mới
        CapNhatPreviewCaiDat()
    End Sub

    ''' <summary>Cập nhật tọa độ Z và vẽ lại preview trong tab Cài đặt.</summary>
    Private Sub CapNhatPreviewCaiDat()
        ' Preview errors are swallowed so editing the height never raises from this tab.
        Try
            If CaiDatShopTuongWPF.CurrentInstance IsNot Nothing Then
                CaiDatShopTuongWPF.CurrentInstance.CapNhatPreviewChieuCao()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Nạp dữ liệu từ đối tượng WallData (đã đọc từ bản vẽ) lên giao diện tab Tường,
    ''' và đặt chế độ "đang sửa" cho một đối tượng tường có sẵn (xét bằng Center).
    ''' </summary>
    Public Sub LoadWallToUI(centerId As ObjectId, data As WallData)
        ' Giữ centerId để nút Cập nhật biết đang sửa đối tượng nào.
        _editingId = centerId

        ' Đẩy thông số tường đã đọc lên form (tên, vật liệu).
        If data.Name.Trim().Length > 0 Then txtTenTuong.Text = data.Name
        ' A blank name or material symbol in the wall data keeps the current form values.
        If data.MaterialSymbol.Trim().Length > 0 Then ChonVatLieu(data.MaterialSymbol)
        ' Đẩy giá trị Fill mà tường đã tạo
        chkFill.IsChecked = data.CoHatch
        ' Đẩy bề rộng tường.
        txtWidth.Text = data.Width.ToString(CultureInfo.InvariantCulture)

        ' Đẩy giá trị Height đã từng nhập tay (bỏ qua nếu không có)
        If data.Height > 0 Then
            ' The flag stops the text assignment from refreshing the preview, but setting the
            ' checkbox still calls chkNhapTrucTiep_Changed, which refreshes it. When the height is
            ' 0, the form's direct-height state is left as it was.
            _dangNap = True
            chkNhapTrucTiep.IsChecked = True
            txtCaoTrucTiep.Text = data.Height.ToString(CultureInfo.InvariantCulture)
            txtCaoTrucTiep.IsEnabled = True ' cần thiết vì đang đưa vào trạng thái cho phép nhập
            _dangNap = False
        End If

        ' Trạng thái Trát 4 mặt.
        NapTratSide(data.PlasterLeft, cboTratTrai, txtTratTraiDay, chkTratTraiHet, txtTratTraiCao)
        ' Each side's plaster data overwrites the matching group of controls, including its
        ' enabled state.
        NapTratSide(data.PlasterRight, cboTratPhai, txtTratPhaiDay, chkTratPhaiHet, txtTratPhaiCao)
        NapTratSide(data.PlasterTop, cboTratTren, txtTratTrenDay, chkTratTrenHet, txtTratTrenCao)
        NapTratSide(data.PlasterBottom, cboTratDuoi, txtTratDuoiDay, chkTratDuoiHet, txtTratDuoiCao)


        ' Bật chế độ "đang sửa" trên giao diện.
        tbDangSua.Text = "Đang sửa tường: " & If(data.Name.Trim().Length > 0, data.Name, "(không tên)") &
                         "  [handle " & centerId.Handle.ToString() & "]"
        ' The handle text and the enabled button mark edit mode until HuyDangSua or a successful
        ' update clears it.
        btnCapNhatTuong.IsEnabled = True
    End Sub

    ''' <summary>Nút "Cập nhật tường": ghi đè đối tượng tường đang sửa bằng cấu hình trên form.</summary>
    Private Sub btnCapNhatTuong_Click(sender As Object, e As RoutedEventArgs)
        ' Only works in edit mode, after LoadWallToUI has stored a target.
        If _editingId.IsNull Then Exit Sub
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub

        Try
            ' The form is first written into WallSettings, and TaoWallData then builds the wall
            ' data from those settings.
            GomVeSetting()
            Dim s = WallSettings.Current
            ' Đổ dữ liệu vào dt.
            Dim dt = s.TaoWallData()
            ' Chiều cao nhập trực tiếp.
            Dim cao = Val(txtCaoTrucTiep.Text)
            ' The typed height overrides only when direct height is checked and the value is
            ' positive; otherwise dt keeps the height TaoWallData gave it.
            If chkNhapTrucTiep.IsChecked.GetValueOrDefault() AndAlso cao > 0 Then dt.Height = cao

            ' Cập nhật tường:
            Using doc.LockDocument()
                ' The document is locked because this runs from a palette click, outside a
                ' command. Tags for all walls are refreshed after the one wall changes.
                WallEngine.UpdateWall(doc.Database, _editingId, dt, s.DrawFill)
                WallEngine.UpdateAllTags(doc.Database)
            End Using
            ' Edit mode is cleared only on success, so after an error the same wall can be updated
            ' again.
            HuyDangSua()
            doc.Editor.WriteMessage(vbLf & "Đã cập nhật tường.")
        Catch ex As System.Exception
            ' Any failure is reported on the command line, not thrown.
            doc.Editor.WriteMessage(vbLf & "Lỗi cập nhật tường: " & ex.Message)
        End Try
    End Sub

    ' =====================================================================
    ' 1. TẠO / CHỈNH SỬA TƯỜNG
    ' =====================================================================
    Private Sub btnVeTuong_Click(sender As Object, e As RoutedEventArgs)
        ' Settings are gathered and saved before the command is queued; the queued command runs
        ' only after this handler returns.
        GomVeSetting()
        WallSettings.Current.Save()
        SendCommand("TVE_SXCAD")
    End Sub

    Private Sub btnChenTuong_Click(sender As Object, e As RoutedEventArgs)
        GomVeSetting()
        WallSettings.Current.Save()
        SendCommand("TCHEN_SXCAD")
    End Sub

    Private Sub btnChuyenTuong_Click(sender As Object, e As RoutedEventArgs)
        GomVeSetting()
        WallSettings.Current.Save()
        SendCommand("TCHUYEN_SXCAD")
    End Sub

    ''' <summary>
    ''' From here on, buttons only queue a command without first gathering the form into
    ''' WallSettings.
    ''' </summary>
    Private Sub btnSuaTuong_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TSUA_SXCAD")
    End Sub

    Private Sub btnXoaTuong_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TXOA_SXCAD")
    End Sub

    Private Sub btnMoLo_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TMOLO_SXCAD")
    End Sub

    Private Sub btnSuaCua_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TSUACUA_SXCAD")
    End Sub

    Private Sub btnDonGiao_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TDONGIAO_SXCAD")
    End Sub

    Private Sub btnXuatNorlazo_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TXUATBAO_SXCAD")
    End Sub


    Private Sub btnDimTuong_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TDIMTUONG_SXCAD")
    End Sub

    Private Sub btnGhiChu_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TGHICHU_SXCAD")
    End Sub
    Private Sub btnXoayGhiChu_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TXOAYGC_SXCAD")
    End Sub

    ' =====================================================================
    ' 2. EXCEL
    ' =====================================================================
    Private Sub btnSoiExcel_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TSOIEXCEL_SXCAD")
    End Sub

    Private Sub btnBamExcel_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TBAMEXCEL_SXCAD")
    End Sub

    Private Sub btnCapNhat_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TCAPNHAT_SXCAD")
    End Sub

    ' =====================================================================
    ' 3. THỐNG KÊ VẬT LIỆU
    ' =====================================================================
    Private Sub btnThongKe_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TTHONGKE_SXCAD")
    End Sub

    Private Sub btnBangKL_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TBANGKL_SXCAD")
    End Sub

    Private Sub btnKLExcel_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TKLEXCEL_SXCAD")
    End Sub

    Private Sub btnNoiKL_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TNOIKL_SXCAD")
    End Sub

    Private Sub btnTatNoi_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TXOANOIKL_SXCAD")
    End Sub

    Private Sub btnMatCat_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TMATCAT_VALLAVAN")
    End Sub

    ' =====================================================================
    ' CÁC LỆNH 3D KHÁC (phục vụ chế độ nhìn 3D)
    ' =====================================================================
    Private Sub btnGhep3D_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TS3DGHEP_SXCAD")
    End Sub
    Private Sub btnTao3D_Click(sender As Object, e As RoutedEventArgs)

        SendCommand("TS3D_SXCAD")
    End Sub
    Private Sub btnXoa3D_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TS3DXOA_SXCAD")
    End Sub

    '===================================
    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)

        ' Objects already picked are used as they are. Otherwise a filtered SelectAll result
        ' becomes the implied selection when it is not empty.
        Dim ed As Editor = Curs.Editor
        Dim SSR As PromptSelectionResult = ed.SelectImplied
        Dim IDs As New List(Of ObjectId)
        Dim result As New List(Of ObjectId)
        If SSR.Status = PromptStatus.OK Then
            IDs = SSR.Value.GetObjectIds.ToList
        Else
            result = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
            If result.Any Then result.SetImpiled()
        End If
        ' Sets a southwest isometric view on the current visual style, then zooms to the
        ' selection.
        EDs.RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")

        ' Resets the cycle so the next ISOVIEWChange click starts from the first entry, SEiso.
        i = 0
    End Sub
    Private Shared i As Integer = 0
    ''' <summary>
    ''' Iso views that ISOVIEWChange_Click steps through, indexed by the shared counter i.
    ''' </summary>
    Private Shared viewIsos As New List(Of String) From {
    "_-view _SEiso ",
    "_-view _SWiso ",
    "_-view _NEiso ",
    "_-view _NWiso "
}
    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)

        ' With i = 3 the click shows NWiso and leaves i at 4; the next click resets it to 0.
        If i > 3 Then i = 0
        ' Increment runs first and returns i+1, then i - 1 reads the new i and gives the old
        ' value, so Min picks the old index. Example: i = 0 shows SEiso and leaves i at 1.
        EDs.RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub
    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        ' Returns to the top view in 2D display.
        EDs.RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub

    '------------------------------------------------
    ' Hỗ trợ WallSettings
    ' --- Ghép just ↔ combo index ---
    Private Function JustToIndex(just As String) As Integer
        ' Combo order is Tim (0), TraiMep (1), PhaiMep (2); IndexToJust is the exact reverse.
        Select Case just
            Case "TraiMep" : Return 1
            Case "PhaiMep" : Return 2
            Case Else : Return 0 ' Tim
        End Select
    End Function

    Private Function IndexToJust(index As Integer) As String
        Select Case index
            Case 1 : Return "TraiMep"
            Case 2 : Return "PhaiMep"
            Case Else : Return "Tim"
        End Select
    End Function
    ' ===== Helper trát 4 mặt =====

    Private Function ModeToIndex(mode As String) As Integer
        ' Combo order is Khong (0), Trong (1), Ngoai (2); unknown text or index falls back to
        ' Khong.
        Select Case mode
            Case "Trong" : Return 1
            Case "Ngoai" : Return 2
            Case Else : Return 0 ' Khong
        End Select
    End Function

    Private Function IndexToMode(index As Integer) As String
        Select Case index
            Case 1 : Return "Trong"
            Case 2 : Return "Ngoai"
            Case Else : Return "Khong"
        End Select
    End Function

End Class
