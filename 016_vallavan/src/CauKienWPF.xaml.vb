' A WPF panel that lets the user pick a component type from LoaiCauKienStore, shows only the
' inputs that the type's TinhChat uses, and queues named AutoCAD commands for drawing, converting,
' editing and reporting. LayThietLap, CanLeDam and LoaiDangChonSymbol expose the current form
' settings, and the shared CurrentInstance gives access to the most recently built panel. Editing
' runs the other way. LoadCauKienToUI fills the form from an existing entity and remembers its
' ObjectId. btnCapNhatCK_Click writes the form back to that entity inside a locked transaction,
' then HuyDangSuaCK clears the edit state. The _dangNap flag stops selection-change defaults from
' firing while NapLoai rebuilds the type list.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Shop_Tuong

Partial Public Class CauKienWPF
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Every constructor call overwrites this, so it always refers to the last panel constructed.
    ''' </summary>
    Public Shared CurrentInstance As CauKienWPF

    Public Sub New()
        InitializeComponent()
        ' Assigned after InitializeComponent, so the published instance already has its controls
        ' created.
        CurrentInstance = Me
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Types are loaded only on the first Loaded event. Layers are reread every time because
        ' the active drawing may have changed since the last load.
        If cboLoai.Items.Count = 0 Then NapLoai()
        NapLayers()
    End Sub

    '------------------------------------------------------------------
    ' DANH MỤC cấu kiện: Combobox lấy từ LoaiCauKienStore
    '------------------------------------------------------------------
    Public Sub NapLoai()
        ' The old selection is captured before ItemsSource is replaced, so it can be restored by
        ' symbol after the refresh.
        Dim truoc = LoaiDangChon()
        ' While this is True, cboLoai_SelectionChanged ignores the index changes below and does
        ' not overwrite the name, layer and colour fields.
        _dangNap = True
        ' A copy of the store's list is bound, so later changes to the store appear only when
        ' NapLoai runs again.
        cboLoai.ItemsSource = New List(Of LoaiCauKien)(LoaiCauKienStore.Items)
        cboLoai.DisplayMemberPath = "Name"
        If cboLoai.Items.Count > 0 Then
            cboLoai.SelectedIndex = 0
            ' If the previous symbol is no longer in the list, the selection stays on the first
            ' item.
            If truoc IsNot Nothing Then ChonLoaiTheoSymbol(truoc.Symbol)
        End If
        _dangNap = False
        ' Selection-change handling was suppressed above, so visibility is refreshed explicitly
        ' here.
        CapNhatHienThi()
    End Sub

    Private Sub ChonLoaiTheoSymbol(symbol As String)
        For i = 0 To cboLoai.Items.Count - 1
            ' Symbols match case-insensitively and the first match wins. With no match,
            ' SelectedIndex is left unchanged.
            If String.Equals(DirectCast(cboLoai.Items(i), LoaiCauKien).Symbol, symbol,
                             StringComparison.OrdinalIgnoreCase) Then
                cboLoai.SelectedIndex = i : Exit For
            End If
        Next
    End Sub

    '------------------------------------------------------------------
    ' LAYERS: Combobox nạp từ các layer của bản vẽ hiện tại
    '------------------------------------------------------------------
    Private Sub NapLayers()
        ' Any failure while reading the layer table is swallowed, leaving the layer list as it
        ' was.
        Try
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            If doc Is Nothing Then Exit Sub
            ' The typed layer text is saved because replacing ItemsSource can reset it.
            Dim truoc = cboLayerCK.Text
            Dim dsLayer As New List(Of String)
            Using tr = doc.Database.TransactionManager.StartTransaction()
                Dim lt = DirectCast(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead), LayerTable)
                For Each id As ObjectId In lt
                    ' Entries that do not cast to LayerTableRecord are skipped.
                    Dim ltr = TryCast(tr.GetObject(id, OpenMode.ForRead), LayerTableRecord)
                    If ltr IsNot Nothing Then dsLayer.Add(ltr.Name)
                Next
                tr.Commit()
            End Using
            ' Layer names are sorted case-insensitively so the list order does not depend on
            ' letter case.
            dsLayer.Sort(StringComparer.OrdinalIgnoreCase)
            cboLayerCK.ItemsSource = dsLayer
            ' An empty previous value falls back to the default layer SXC_CK.
            cboLayerCK.Text = If(String.IsNullOrEmpty(truoc), "SXC_CK", truoc)
        Catch
        End Try
    End Sub

    Private Function LoaiDangChon() As LoaiCauKien
        Return TryCast(cboLoai.SelectedItem, LoaiCauKien)
    End Function

    Public Function LoaiDangChonSymbol() As String
        Dim lo = LoaiDangChon()
        ' Returns an empty string both when nothing is selected and when the selected type has no
        ' Symbol.
        Return If(lo Is Nothing, "", If(lo.Symbol, ""))
    End Function

    '------------------------------------------------------------------
    ' Nút ẩn/hiện/toggle liên kết
    '------------------------------------------------------------------
    Private Sub btnAnCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKAN_VALLAVAN")
    End Sub

    Private Sub btnHienCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKHIEN_VALLAVAN")
    End Sub

    Private Sub btnTatNoiCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TXOANOIKL_SXCAD")
    End Sub

    Private Sub btnNoiKLCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("TNOIKL_SXCAD")
    End Sub

    ' Bảng màu gợi ý theo thứ tự loại trong danh mục
    Private Shared ReadOnly BangMauCK As Short() = {
        1, 2, 3, 4, 5, 6, 30, 40, 90, 130, 210, 200, 150, 11, 21, 41, 51, 231, 96, 171}
    ''' <summary>
    ''' Finds the type's position in the store, by reference or by case-insensitive symbol, and uses
    ''' that position to pick a colour from BangMauCK. A type not found keeps index 0 and gets
    ''' colour 1.
    ''' </summary>
    Private Function MauGoiY(lo As LoaiCauKien) As Short
        Dim idx As Integer = 0
        For i = 0 To LoaiCauKienStore.Items.Count - 1
            If LoaiCauKienStore.Items(i) Is lo OrElse
               String.Equals(LoaiCauKienStore.Items(i).Symbol, lo.Symbol,
                             StringComparison.OrdinalIgnoreCase) Then
                idx = i : Exit For
            End If
        Next
        ' The index wraps around the 20-entry table. For example, index 7 gives 90, and index 21
        ' gives 21 Mod 20 = 1, which gives 2.
        Return BangMauCK(idx Mod BangMauCK.Length)
    End Function

    '------------------------------------------------------------------
    ' ẨN/HIỆN INPUT THEO TÍNH CHẤT
    ' Đổi loại cấu kiện → chỉ các ô liên quan mới hiện:
    '  - cao   : TT_CAO/cột/tường khác/dầm (LT, GT, DM)
    '  - dày   : SAN_DAY/tường khác. Dầm DM = "rộng dầm"
    '  - cao chắn cửa : chỉ Tường thu hồi
    '  - cao độ: Dầm GT (giằng) hoặc Dầm LT (lanh tô)
    ' Ghi chú loại: KL tính theo đơn vị nào (dài/diện tích/khối/điểm)
    '------------------------------------------------------------------
    Private Sub CapNhatHienThi()
        ' Exits when the row elements do not exist yet, so early calls change nothing.
        If rowCao Is Nothing OrElse rowDay Is Nothing OrElse rowRongXY Is Nothing Then Exit Sub
        Dim lo = LoaiDangChon()
        ' With no type selected, the layout used is TT_MET, which hides every optional row and
        ' shows the length note.
        Dim tc As String = If(lo IsNot Nothing, lo.TinhChat, "TT_MET")
        Dim daLT As Boolean = (tc = "DAM" AndAlso lo IsNot Nothing AndAlso
                               String.Equals(lo.Symbol, "LT", StringComparison.OrdinalIgnoreCase))
        Dim daGT As Boolean = (tc = "DAM" AndAlso lo IsNot Nothing AndAlso
                               String.Equals(lo.Symbol, "GT", StringComparison.OrdinalIgnoreCase))
        ' Any DAM type whose symbol is neither LT nor GT gets the full beam layout.
        Dim daDM As Boolean = (tc = "DAM" AndAlso Not daLT AndAlso Not daGT)
        Dim laTH As Boolean = (tc = "TUONG_KHAC" AndAlso lo IsNot Nothing AndAlso
                               String.Equals(lo.Symbol, "TH", StringComparison.OrdinalIgnoreCase))

        ' For example, COT shows height, the X/Y row and the plaster row, but hides thickness.
        rowCao.Visibility = If((tc = "TT_CAO" OrElse tc = "COT" OrElse tc = "TUONG_KHAC" OrElse
                                daLT OrElse daGT OrElse daDM), Visibility.Visible, Visibility.Collapsed)
        rowDay.Visibility = If((tc = "SAN_DAY" OrElse tc = "TUONG_KHAC" OrElse daDM), Visibility.Visible, Visibility.Collapsed)
        ' The same txtDayCK input is relabelled as beam width for DM beams.
        lblDayCK.Text = If(daDM, "Rộng dầm:", "Chiều dày:")
        rowCaoChan.Visibility = If(laTH, Visibility.Visible, Visibility.Collapsed)
        rowCaoDo.Visibility = If((daGT OrElse daLT), Visibility.Visible, Visibility.Collapsed)
        rowNgam.Visibility = If(daLT, Visibility.Visible, Visibility.Collapsed)   ' ngàm lanh tô
        rowDamSan.Visibility = If(daDM, Visibility.Visible, Visibility.Collapsed)
        rowTruSanDam.Visibility = If(daDM, Visibility.Visible, Visibility.Collapsed)
        rowCanLeDam.Visibility = If(daDM OrElse tc = "TUONG_KHAC", Visibility.Visible, Visibility.Collapsed)
        rowRongXY.Visibility = If(tc = "COT", Visibility.Visible, Visibility.Collapsed)
        rowTratCot.Visibility = If((tc = "COT" OrElse tc = "TUONG_KHAC"), Visibility.Visible, Visibility.Collapsed)
        ' Vẽ/chuyển đổi áp dụng mọi tính chất
        btnVeCK.IsEnabled = True
        btnChuyenCK.IsEnabled = True
        Select Case tc
            Case "TT_CAO"
                tbGhiChuLoai.Text = "Vẽ/chọn pline hoặc line — KL = chiều dài × chiều cao (m²)."
            Case "TT_MET"
                tbGhiChuLoai.Text = "Vẽ/chọn pline hoặc line — KL = chiều dài vẽ (m dài)."
            Case "SAN_DAY"
                tbGhiChuLoai.Text = "Vẽ pline KÍN hoặc chuyển từ pline kín — KL = diện tích × dày (m³)."
            Case "PHU_M2"
                tbGhiChuLoai.Text = "Vẽ pline KÍN hoặc chuyển từ pline kín — KL = diện tích (m²)."
            Case "LO_TRU"
                tbGhiChuLoai.Text = "Vẽ pline KÍN — diện tích để TRỪ vào sàn/trần (Pha 1 liệt kê riêng)."
            Case "COT"
                tbGhiChuLoai.Text = "Chèn theo điểm (block X×Y có hatch) hoặc chuyển từ pline KÍN hình bất kỳ. KL = tiết diện × cao (m³); trát = chu vi × cao trát (m²). Trừ tường: bước sau."
            Case "DAM"
                If daLT Then
                    tbGhiChuLoai.Text = "LANH TÔ: Vẽ = click 2 mép cửa (tự kéo ngàm 2 bên, dày = dày tường, đáy = mép trên cửa). Chuyển đổi = quét tường → tự sinh cho mọi cửa."
                ElseIf daGT Then
                    tbGhiChuLoai.Text = "GIẰNG: Vẽ = pline liên tục bất kỳ đâu; rộng tự dò = dày tường (không thấy thì nhập); cao + cao độ nhập. Chuyển đổi = quét line/pline có sẵn."
                Else
                    tbGhiChuLoai.Text = "DẦM: Vẽ pline có jig theo căn lề tim/mép (như tường). Đáy dầm = cao độ sàn trên − cao dầm (tab Cài đặt). BT trừ giao dầm-dầm; VK thành 2×(cao−dày sàn) + đáy trừ tường/cột đỡ."
                End If
            Case "TUONG_KHAC"
                If laTH Then
                    tbGhiChuLoai.Text = "TƯỜNG THU HỒI: vẽ 3 điểm CHÂN – ĐỈNH – CHÂN (tự tách 2 đoạn; Chiều cao = cao đỉnh, Cao chân thường = 0); gõ 2Diem để vẽ 1 đoạn H1→H2 (tam giác vuông/hình thang). KL xây = dài × dày × cao trung bình."
                Else
                    tbGhiChuLoai.Text = "TƯỜNG CONG: Vẽ = pick 3 điểm (đầu – điểm trên cung – cuối); Chuyển đổi từ ARC/pline cong. KL xây = dài cung × dày × cao; trát 2 mặt theo Mode."
                End If
            ' An unknown TinhChat clears the note. Every row except the height row for known types
            ' stays hidden.
            Case Else
                tbGhiChuLoai.Text = ""
        End Select
    End Sub

    Private Sub chkTratCotHet_Changed(sender As Object, e As RoutedEventArgs)
        If txtTratCotCao Is Nothing Then Exit Sub
        ' A null check state counts as checked, so the plaster-height box stays disabled.
        txtTratCotCao.IsEnabled = Not (chkTratCotHet.IsChecked.GetValueOrDefault(True))
    End Sub

    Private Sub cboLoai_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Skipped while NapLoai rebuilds the list, so restoring a selection does not reset the
        ' user's fields.
        If _dangNap Then Exit Sub
        Dim lo = LoaiDangChon()
        If lo IsNot Nothing Then
            If txtTenCK IsNot Nothing Then txtTenCK.Text = lo.Symbol
            ' The suggested layer is the prefix plus the symbol, for example SXC_COT for symbol
            ' COT.
            If cboLayerCK IsNot Nothing Then cboLayerCK.Text = "SXC_" & lo.Symbol
            If txtMauCK IsNot Nothing Then txtMauCK.Text = CStr(CInt(MauGoiY(lo)))
            ' Dầm DM: cao mặc định = chiều cao dầm đã lưu; dày mặc định 220
            If lo.TinhChat = "DAM" AndAlso String.Equals(lo.Symbol, "DM", StringComparison.OrdinalIgnoreCase) Then
                If txtCaoCK IsNot Nothing Then txtCaoCK.Text = CStr(CInt(WallSettings.Current.BeamHeight))
                ' Val returns 0 for empty or non-numeric text, so only a thickness of 100 or less
                ' is replaced by 220. Larger widths the user entered are kept.
                If txtDayCK IsNot Nothing AndAlso Val(txtDayCK.Text) <= 100 Then txtDayCK.Text = "220"
            End If
        End If
        CapNhatHienThi()
    End Sub

    '------------------------------------------------------------------
    ' ĐỌC THIẾT LẬP HIỆN TẠI TỪ UI
    ' Trả về CauKienData tạm, tinhChat, tenLayer, mau để truyền vào lệnh AutoCAD.
    '------------------------------------------------------------------
    Public Function LayThietLap(ByRef data As CauKienData, ByRef tinhChat As String,
                                 ByRef tenLayer As String, ByRef mau As Short) As Boolean
        ' Returns False and leaves every ByRef argument untouched when no type is selected. Val
        ' reads the leading number of each text box and gives 0 otherwise.
        Dim lo = LoaiDangChon()
        If lo Is Nothing Then Return False   ' danh sách trống → yêu cầu tạo ở tab Tường
        tinhChat = lo.TinhChat
        data = New CauKienData() With {
            .Ten = txtTenCK.Text.Trim(),
            .Loai = lo.Symbol,
            .Cao = Val(txtCaoCK.Text),
            .Day = Val(txtDayCK.Text)
        }
        ' A blank name falls back to the type symbol.
        If data.Ten.Length = 0 Then data.Ten = lo.Symbol
        If tinhChat = "COT" OrElse tinhChat = "TUONG_KHAC" Then
            ' Cột: X×Y
            If tinhChat = "COT" Then
                data.RongX = Val(txtRongX.Text)
                ' For columns, the Y size is stored in Day and overwrites the thickness.
                ' LoadCauKienToUI reverses this by showing Day in txtRongY.
                data.Day = Val(txtRongY.Text)   ' Y → lưu vào Day
            End If
            ' Index 0 or no selection (-1) both give an empty plaster mode.
            Select Case cboTratCot.SelectedIndex
                Case 1 : data.TratMode = "Trong"
                Case 2 : data.TratMode = "Ngoai"
                Case Else : data.TratMode = ""
            End Select
            data.TratDay = Val(txtTratCotDay.Text)
            ' TratCao = 0 means plaster to full height, matching LoadCauKienToUI, which ticks the
            ' box when TratCao is 0 or less.
            data.TratCao = If(chkTratCotHet.IsChecked.GetValueOrDefault(True), 0, Val(txtTratCotCao.Text))
        End If
        ' These fields are filled for every type, even when their rows are hidden. Negative values
        ' are clamped to 0, except CaoDo, which may stay negative.
        data.CaoChan = Math.Max(0, Val(txtCaoChanCK.Text))
        data.Ngam = Math.Max(0, Val(txtNgamCK.Text))          ' ngàm lanh tô
        data.CaoDo = Val(txtCaoDoCK.Text)                     ' cao độ mép trên
        data.CaoSan = Math.Max(0, Val(txtCaoSanCK.Text))      ' Dầm: cao sàn trên (BT trừ trần, VK nâng trần)
        data.TruSan = chkTruSanDam.IsChecked.GetValueOrDefault(False)
        tenLayer = cboLayerCK.Text.Trim()
        ' An empty layer name falls back to SXC_CK, the same default NapLayers uses.
        If tenLayer.Length = 0 Then tenLayer = "SXC_CK"
        ' The colour is clamped to 1–255. For example, "300" gives 255, and empty text gives 0,
        ' which becomes 1.
        mau = CShort(Math.Max(1, Math.Min(255, CInt(Val(txtMauCK.Text)))))
        Return True
    End Function

    ' Căn lề dầm: 0=Tim 1=TraiMep 2=PhaiMep
    Public Function CanLeDam() As String
        ' Index -1 (nothing selected) falls through to centre alignment, "Tim".
        Select Case cboCanLeDam.SelectedIndex
            Case 1 : Return "TraiMep"
            Case 2 : Return "PhaiMep"
            Case Else : Return "Tim"
        End Select
    End Function

    '------------------------------------------------------------------
    ' ĐỔ DỮ LIỆU CẤU KIỆN LÊN FORM (khi chọn một cấu kiện đã vẽ để sửa)
    '------------------------------------------------------------------
    Public _editingId As ObjectId = ObjectId.Null
    Private _editingData As CauKienData = Nothing
    Private _dangNap As Boolean = False

    Public Sub LoadCauKienToUI(id As ObjectId, data As CauKienData, tenLayer As String)
        ' Changing the selection here fires cboLoai_SelectionChanged, which suggests name, layer,
        ' colour and, for DM, height and thickness. The lines below then overwrite those, except
        ' the colour, so this call must come first. If the symbol is not found, the previous type
        ' stays selected.
        ChonLoaiTheoSymbol(data.Loai)
        txtTenCK.Text = data.Ten
        txtCaoCK.Text = data.Cao.ToString("0.##")
        txtDayCK.Text = data.Day.ToString("0.##")
        txtCaoDoCK.Text = data.CaoDo.ToString("0.##")
        txtNgamCK.Text = data.Ngam.ToString("0.##")
        txtCaoSanCK.Text = data.CaoSan.ToString("0.##")
        chkTruSanDam.IsChecked = data.TruSan
        txtCaoChanCK.Text = data.CaoChan.ToString("0.##")
        txtRongX.Text = data.RongX.ToString("0.##")
        ' Day fills both the thickness box and the column Y box, because columns keep Y in Day.
        txtRongY.Text = data.Day.ToString("0.##")   ' cột: Y = Day
        ' Trát cột/tường: mode/dày/cao
        Select Case If(data.TratMode, "").Trim().ToUpperInvariant()
            Case "TRONG" : cboTratCot.SelectedIndex = 1
            Case "NGOAI" : cboTratCot.SelectedIndex = 2
            Case Else : cboTratCot.SelectedIndex = 0
        End Select
        txtTratCotDay.Text = data.TratDay.ToString("0.##")
        ' A stored TratCao of 0 or less means plastering to the full height.
        chkTratCotHet.IsChecked = (data.TratCao <= 0)   ' trát tới hết cao
        txtTratCotCao.Text = data.TratCao.ToString("0.##")
        ' The enabled state is set directly, applying the same rule as chkTratCotHet_Changed.
        txtTratCotCao.IsEnabled = Not chkTratCotHet.IsChecked.GetValueOrDefault(True)
        If tenLayer IsNot Nothing AndAlso tenLayer.Length > 0 Then cboLayerCK.Text = tenLayer
        ' The edit target is recorded only after the form has been filled.
        _editingId = id
        _editingData = data
        tbDangSuaCK.Text = "Đang sửa: " & data.Ten & " [handle " & id.Handle.ToString() & "]"
        btnCapNhatCK.IsEnabled = True
    End Sub

    ''' <summary>
    ''' Clears the edit target. The update button stays disabled until LoadCauKienToUI is called
    ''' again.
    ''' </summary>
    Public Sub HuyDangSuaCK()
        _editingId = ObjectId.Null
        _editingData = Nothing
        tbDangSuaCK.Text = "(Chưa chọn cấu kiện nào để sửa)"
        btnCapNhatCK.IsEnabled = False
    End Sub

    '------------------------------------------------------------------
    ' GỬI LỆNH AUTOCAD
    '------------------------------------------------------------------
    Private Sub SendCommand(cmd As String)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The command name plus a carriage return is queued to the active document with echo on.
        ' It runs after the current event finishes, and nothing happens when no drawing is open.
        If doc IsNot Nothing Then doc.SendStringToExecute(cmd & vbCr, True, False, True)
    End Sub

    Private Sub btnVeCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKVE_VALLAVAN")
    End Sub

    Private Sub btnChuyenCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKCHUYEN_VALLAVAN")
    End Sub

    Private Sub btnMoLoCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKMOLO_VALLAVAN")
    End Sub

    Private Sub btnDongBoLT_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKDONGBOLT_VALLAVAN")
    End Sub

    Private Sub btnTrimDam_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKDONGIAO_VALLAVAN")
    End Sub

    Private Sub btnSuaLoCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKSUALO_VALLAVAN")
    End Sub

    Private Sub btnXoaLoCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKXOALO_VALLAVAN")
    End Sub

    Private Sub btnGhiChuCot_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKGHICHU_VALLAVAN")
    End Sub

    Private Sub btnSuaCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKSUA_VALLAVAN")
    End Sub

    Private Sub btnXoaCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKXOA_VALLAVAN")
    End Sub

    Private Sub btnThongKeCK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CKTHONGKE_VALLAVAN")
    End Sub

    Private Sub btnCapNhatCK_Click(sender As Object, e As RoutedEventArgs)
        ' There is nothing to update until LoadCauKienToUI has set an entity.
        If _editingId.IsNull Then Exit Sub
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        Try
            Dim d As CauKienData = Nothing
            Dim tc As String = "", lay As String = "", ml As Short = 4
            ' ml's initial value 4 is never used, because a False result exits before the
            ' transaction.
            If Not LayThietLap(d, tc, lay, ml) Then Exit Sub   ' danh sách trống → yêu cầu tạo ở tab Tường
            ' The document is locked because this runs from a panel event rather than inside a
            ' command.
            Using doc.LockDocument()
                Using tr = doc.Database.TransactionManager.StartTransaction()
                    ' If the id does not resolve to an Entity, nothing is changed but the
                    ' transaction still commits.
                    Dim ent = TryCast(tr.GetObject(_editingId, OpenMode.ForWrite), Entity)
                    If ent IsNot Nothing Then
                        Dim br = TryCast(ent, BlockReference)
                        ' Cột: vẽ lại block chữ nhật theo X/Y; hình phức thì giữ kích thước thật
                        If tc = "COT" AndAlso br IsNot Nothing Then
                            Dim x As Double = d.RongX
                            Dim y As Double = d.Day
                            If CauKienEngine.VeLaiBlockCotChuNhat(doc.Database, tr, br, x, y) Then
                                ' Sizes are clamped to at least 1. For example, X = 220 and Y =
                                ' 300 give DienTich 66000 and ChuVi 2 × 520 = 1040.
                                d.DienTich = Math.Max(1, x) * Math.Max(1, y)
                                d.ChuVi = 2 * (Math.Max(1, x) + Math.Max(1, y))
                            Else
                                CauKienEngine.DoKichThuocCot(tr, br, d)
                                ' Warns only when the measured size differs from the typed size by
                                ' more than 1 unit on either axis.
                                If Math.Abs(x - d.RongX) > 1 OrElse Math.Abs(y - d.Day) > 1 Then
                                    doc.Editor.WriteMessage(vbLf & "⚠ Cột hình phức/đã đục lỗ — KHÔNG vẽ lại theo X/Y nhập; kích thước giữ theo hình thật.")
                                End If
                            End If
                        End If
                        ' Data is attached and the layer and colour are applied before the
                        ' geometry rebuilds below, which receive the same d.
                        CauKienEngine.GanData(doc.Database, tr, ent, d)
                        CauKienEngine.ApDungThe(doc.Database, tr, ent, lay, ml, d.Ten)
                        ' Dầm DM: dựng lại hình
                        If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline AndAlso
                           DamEngine.LaDamDM(d) Then
                            DamEngine.VeLaiVoDamVaLanCan(doc.Database, tr, ent.ObjectId, d)
                        End If
                        ' Cột: cập nhật ghi chú
                        If tc = "COT" AndAlso TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                            CauKienEngine.DatGhiChuCot(doc.Database, tr, ent.ObjectId, d)
                        End If
                        ' Tường khác: vẽ lại
                        If tc = "TUONG_KHAC" AndAlso TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                            DamEngine.VeVoDam(doc.Database, tr, ent.ObjectId, d)
                        End If
                    End If
                    ' A single commit applies the data, styling and rebuilt geometry together.
                    tr.Commit()
                End Using
            End Using
            ' The edit state is cleared only on success. An exception skips this line, so the same
            ' entity can be updated again.
            HuyDangSuaCK()
            ' A failed regen is ignored, so the success message is still printed.
            Try : doc.Editor.Regen() : Catch : End Try
            doc.Editor.WriteMessage(vbLf & "Đã cập nhật cấu kiện.")
        Catch ex As Exception
            ' On an exception the transaction is disposed without Commit, so none of its changes
            ' are kept, and the message goes to the command line.
            doc.Editor.WriteMessage(vbLf & "Lỗi cập nhật cấu kiện: " & ex.Message)
        End Try
    End Sub

End Class
