' Lets a user view and edit steel-bar block references from a WPF palette, and adds two AutoCAD
' commands that pick those blocks. EDITTHEP_VALLAVAN selects insertions whose name contains
' "thep-loai", shows the shared palette instance, and passes the ids to LoadBlockInfo or
' LoadMultiBlockInfo. Those methods fill the form from the DKT, KHT, M1, M2 and M attributes and
' from the L1–L5 and D1–D2 dynamic properties, and they enable only the fields that can be edited.
' BtnLuu_Click writes the enabled fields back, rebuilds DKT and can swap the block definition.
' CHONTHEP_CANCHUYEN_VALLAVAN rewrites DKT between the plain format and the count-plus-length
' format, based on a shared flag that the panel sets before it sends the command.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports vallavan.Mat_Bang_Dam

Public Class EditThepBlockWPF
    ''' <summary>
    ''' Id used in single-block mode; it is null whenever a multi-selection is loaded, and
    ''' BtnLuu_Click falls back to it only when _selectedBlockIds is empty.
    ''' </summary>
    Private _selectedBlockId As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Ids used in multi-block mode; when this list is not empty, BtnLuu_Click saves to all of them
    ''' and ignores _selectedBlockId.
    ''' </summary>
    Private _selectedBlockIds As New List(Of ObjectId)() ' Chọn nhiều
    ''' <summary>
    ''' Upper-case or raw name of the block loaded in single mode. BtnLuu_Click compares the chosen
    ''' type against it to decide whether to swap the block definition.
    ''' </summary>
    Private _originalBlockName As String = "" ' Tên block gốc ban đầu

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Không làm gì
    End Sub

    ' ====================================================================
    ' CHỌN LOẠI THÉP — Ngăn ComboBox tự mở DropDown
    ' ====================================================================
    Private Sub cboLoaiThep_DropDownOpened(sender As Object, e As EventArgs)
        ' The list is closed as soon as it opens, so the user never sees its items; the load
        ' methods set the selection in code.
        cboLoaiThep.IsDropDownOpen = False
    End Sub

    ' ====================================================================
    ' CHỌN NHIỀU | Gửi lệnh EDITTHEP_VALLAVAN để chọn block thép
    ' ====================================================================
    Private Sub BtnChonNhieu_Click(sender As Object, e As RoutedEventArgs)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter. The command runs through the command line, so its
        ' selection prompt runs in a command context and not inside the palette's click handler.
        doc.SendStringToExecute("EDITTHEP_VALLAVAN ", True, False, False)
    End Sub

    ' ====================================================================
    ' COMMAND: EDITTHEP_VALLAVAN — Chọn nhiều block thép để sửa
    ' ====================================================================
    <CommandMethod("EDITTHEP_VALLAVAN")>
    Public Shared Sub EditThepNhieu_VALLAVAN_cmd()
        ' Shared command: it cannot use Me, so it reaches the form through the instance stored in
        ' Tao_Thep.MyCommands.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db As Database = doc.Database

        ' The filter passes only INSERT entities, so every selected object is a block reference or
        ' an object that the TryCast below turns into Nothing.
        Dim Kq = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "INSERT")}))
        If Kq.Status <> PromptStatus.OK Then Exit Sub

        ' Thu thập tất cả block thép
        Dim blockIds As New List(Of ObjectId)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            For Each selectedObj As Object In Kq.Value
                Dim br As BlockReference = TryCast(tr.GetObject(selectedObj.ObjectId, OpenMode.ForRead), BlockReference)
                ' Case-insensitive name test, so "THEP-LOAI 1" and "Thep-Loai 2" both qualify;
                ' other inserts in the selection are silently dropped.
                If br IsNot Nothing AndAlso br.RealName().ToLower().Contains("thep-loai") Then
                    blockIds.Add(selectedObj.ObjectId)
                End If
            Next
            ' Commit only closes the read-only transaction; nothing was modified.
            tr.Commit()
        End Using

        If blockIds.Count = 0 Then
            ed.WriteMessage(ControlChars.Lf & "Không tìm thấy block thép!")
            Exit Sub
        End If

        ' Hiện palette
        If Tao_Thep.MyCommands._EditThepBlockWPF Is Nothing Then Tao_Thep.MyCommands._EditThepBlockWPF = New EditThepBlockWPF()
        Tao_Thep.MyCommands.ShowFGCPaletteSet()
        ' Brings the palette at index 3 of the palette set to the front.
        Tao_Thep.MyCommands.t1palette.Activate(3)

        ' One block goes to the single-block loader, which also enables the type combo box; two or
        ' more go to the set-based loader.
        If blockIds.Count = 1 Then
            Tao_Thep.MyCommands._EditThepBlockWPF.LoadBlockInfo(blockIds(0))
        Else
            Tao_Thep.MyCommands._EditThepBlockWPF.LoadMultiBlockInfo(blockIds)
        End If
    End Sub

    ' ====================================================================
    ' CLEAR ALL | Trả lại trạng thái ban đầu
    ' ====================================================================
    Private Sub ClearAll()
        ' Clears both selection fields, so a later Save finds no target and reports that no block
        ' is chosen.
        _selectedBlockIds.Clear()
        _selectedBlockId = ObjectId.Null
        cboLoaiThep.SelectedIndex = -1
        cboLoaiThep.IsEnabled = False
        txtSHT.Text = ""
        txtDK.Text = ""
        txtKhoangRai.Text = ""
        txtChieuDai.Text = ""
        txtKhoangRaiD.Text = ""
        txtMocTrai.Text = ""
        txtMocPhai.Text = ""
        txtMocTron.Text = ""
        txtSHT.IsEnabled = False
        txtDK.IsEnabled = False
        txtKhoangRai.IsEnabled = False
        txtMocTrai.IsEnabled = False
        txtMocPhai.IsEnabled = False
        txtMocTron.IsEnabled = False
        btnLuu.IsEnabled = False
        statusText.Text = ""
    End Sub

    Private Sub btnThongKe_Click(sender As Object, e As RoutedEventArgs)
        ' If Kiem_Tra_Ban_Quyen99 returns Nothing, the Active_main dialog is shown modally and the
        ' statistics step does not run.
        Dim Accmdi = New Active_main
        Dim khongchophep = Accmdi.Kiem_Tra_Ban_Quyen99()
        If khongchophep = Nothing Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Accmdi) : Exit Sub
        Dim kq = MessageBox.Show("Bạn có muốn đánh lại số hiệu thép không?", "Thống kê thép sàn", MessageBoxButton.YesNo, MessageBoxImage.Question)
        ' The Yes/No answer is passed on as a Boolean flag to ThongKeThepSanNew.
        Dim kq1 As Boolean = (kq = MessageBoxResult.Yes)

        ' The name and quantity texts come from the TenCK and SoluongCK boxes of the taodamwpf
        ' panel, so that panel must already exist; a table is drawn only when the result has
        ' items.
        Dim ketqua = clsThepCoKhoangRai.ThongKeThepSanNew(Mat_Bang_Dam.MyCommands.taodamwpf.TenCK.Text, Mat_Bang_Dam.MyCommands.taodamwpf.SoluongCK.Text, kq1)
        If ketqua.Any Then TongHopBlockSteels.DrawTable(ketqua)
    End Sub

    ' ====================================================================
    ' LOAD BLOCK | Đọc attributes và parameters → hiện lên form (1 block)
    ' ====================================================================
    Public Sub LoadBlockInfo(brId As ObjectId)
        ' Clearing the list puts the form in single-block mode, because BtnLuu_Click gives the
        ' list priority over _selectedBlockId.
        _selectedBlockIds.Clear()
        _selectedBlockId = brId
        If brId = ObjectId.Null Then
            ClearAll()
            Exit Sub
        End If

        ' Only reads are done, so no document lock is taken here.
        Dim db = HostApplicationServices.WorkingDatabase
        Using tr = db.TransactionManager.StartTransaction()
            Dim br As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
            If br Is Nothing Then
                ClearAll()
                tr.Commit()
                Exit Sub
            End If

            ' The name is kept for type detection now and for the type-change check at save time.
            Dim blName = br.RealName()
            _originalBlockName = blName

            ' ĐÁNH TYPE LOẠI THÉP
            If blName.ToUpper.Contains("THEP-LOAI 1") Then
                ' Index order 0/1/2 must match the loaiThepNames array in BtnLuu_Click. If no name
                ' matches, the combo keeps its previous index.
                cboLoaiThep.SelectedIndex = 0
            ElseIf blName.ToUpper.Contains("THEP-LOAI 2") Then
                cboLoaiThep.SelectedIndex = 1
            ElseIf blName.ToUpper.Contains("THEP-LOAI 3") Then
                cboLoaiThep.SelectedIndex = 2
            End If
            cboLoaiThep.IsEnabled = True

            ' ĐỌC DKT → PARSE %%C{dk}a{khoangRai}-L={length}
            Dim dkt_raw = br.Attribute("DKT")
            Dim dkVal = ""
            Dim khoangRaiVal = ""
            If dkt_raw.Length > 0 Then
                Dim pos = dkt_raw.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                If pos >= 0 Then
                    Dim segment = dkt_raw.Substring(pos)
                    Dim lPos = segment.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                    ' lPos is never 0 here, because the segment starts with "%%C".
                    If lPos > 0 Then segment = segment.Substring(0, lPos)
                    Dim cleaned = segment.Replace("%%C", "").Replace("%%c", "")
                    ' Both "a" and "@" separate diameter from spacing; only a lower-case "a"
                    ' counts, so "%%C10A200" stays in one part and gives an empty spacing.
                    Dim parts = cleaned.Split("a"c, "@"c)
                    If parts.Length >= 1 Then dkVal = parts(0)
                    If parts.Length >= 2 Then khoangRaiVal = parts(1)
                End If
            End If

            Dim khtVal = br.Attribute("KHT")
            Dim l4Prop = br.DoubleProperty("L4")
            Dim l5Prop = br.DoubleProperty("L5")

            ' Móc: dùng DoubleProperty nếu > 0, fallback sang Attribute
            Dim mocTraiVal = If(l4Prop > 0, l4Prop.ToString("0.##"), br.Attribute("M1"))
            Dim mocPhaiVal = If(l5Prop > 0, l5Prop.ToString("0.##"), br.Attribute("M2"))
            Dim mocTronGiuaVal = br.Attribute("M")

            ' Chiều dài: L1 + L3 (Dynamic Block properties)
            Dim l1 = br.DoubleProperty("L1")  ' Bên trái
            Dim l3 = br.DoubleProperty("L3")  ' Bên phải
            ' Length shown is L1 + L3, for example 1500 + 2000 → "3500"; hook lengths are not
            ' included here.
            txtChieuDai.Text = (l1 + l3).ToString("0.##")

            ' Khoảng rải: D1 + D2
            Dim d1 = br.DoubleProperty("D1")
            Dim d2 = br.DoubleProperty("D2")
            ' Spread width shown is D1 + D2; both it and the length are display-only and are not
            ' written back by Save.
            txtKhoangRaiD.Text = (d1 + d2).ToString("0.##")

            txtSHT.Text = khtVal
            txtDK.Text = dkVal
            txtKhoangRai.Text = khoangRaiVal
            txtMocTrai.Text = mocTraiVal
            txtMocPhai.Text = mocPhaiVal
            txtMocTron.Text = mocTronGiuaVal

            ' Chỉ enable SHT, ĐK, KR
            txtSHT.IsEnabled = True
            txtDK.IsEnabled = True
            txtKhoangRai.IsEnabled = True
            btnLuu.IsEnabled = True

            ' LOẠI THÉP: enable/disable móc theo loại
            Dim upperName = blName.ToUpper()
            ' Type 1 has no editable hooks, type 2 edits left/right hooks (M1/M2 and L4/L5), and
            ' type 3 edits only the M hook. A name that matches none of them leaves the hook
            ' fields in their previous enabled state.
            If upperName.Contains("THEP-LOAI 1") Then
                txtMocTrai.IsEnabled = False
                txtMocPhai.IsEnabled = False
                txtMocTron.IsEnabled = False
            ElseIf upperName.Contains("THEP-LOAI 2") Then
                txtMocTrai.IsEnabled = True
                txtMocPhai.IsEnabled = True
                txtMocTron.IsEnabled = False
            ElseIf upperName.Contains("THEP-LOAI 3") Then
                txtMocTrai.IsEnabled = False
                txtMocPhai.IsEnabled = False
                txtMocTron.IsEnabled = True
            End If

            statusText.Text = "Đã tải thông tin block. Sửa và ấn Lưu để cập nhật."
            statusText.Foreground = New Media.SolidColorBrush(Media.Colors.LimeGreen)

            tr.Commit()
        End Using
    End Sub

    ' ====================================================================
    ' LOAD MULTI BLOCK | Đọc attributes từ nhiều block → hiện common values
    ' Field giống nhau → giữ nguyên | Field khác nhau → để rỗng + disable
    ' ====================================================================
    Public Sub LoadMultiBlockInfo(brIds As List(Of ObjectId))
        ' The caller's list object itself is stored, not a copy.
        _selectedBlockIds = brIds
        _selectedBlockId = ObjectId.Null

        If brIds Is Nothing OrElse brIds.Count = 0 Then
            ClearAll()
            Exit Sub
        End If

        Dim db = HostApplicationServices.WorkingDatabase

        Using tr = db.TransactionManager.StartTransaction()
            ' Thu thập attribute từ mỗi block
            Dim loaiSet As New HashSet(Of String)
            For Each brId In brIds
                Dim br As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
                If br IsNot Nothing Then
                    loaiSet.Add(br.RealName().ToUpper())
                End If
            Next

            ' Each set gathers the distinct values of one field, empty strings included. A count
            ' of 1 means every block agrees and the field can be edited in bulk. For DKT
            ' "%%C10a200", "%%C10a200" and "%%C12a200", the diameter set is {"10","12"} and gets
            ' disabled, while spacing {"200"} stays editable.
            Dim dkSet As New HashSet(Of String)
            Dim khoangRaiSet As New HashSet(Of String)
            Dim shtSet As New HashSet(Of String)
            Dim mocTraiSet As New HashSet(Of String)
            Dim mocPhaiSet As New HashSet(Of String)
            Dim mocTronSet As New HashSet(Of String)

            For Each brId In brIds
                Dim br As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
                If br Is Nothing Then Continue For

                ' 1. ĐK and KR (from DKT parsing)
                Dim dkt_raw = br.Attribute("DKT")
                Dim dkVal = ""
                Dim khoangRaiVal = ""
                If dkt_raw.Length > 0 Then
                    Dim pos = dkt_raw.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                    If pos >= 0 Then
                        Dim segment = dkt_raw.Substring(pos)
                        Dim lPos = segment.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                        If lPos > 0 Then segment = segment.Substring(0, lPos)
                        Dim cleaned = segment.Replace("%%C", "").Replace("%%c", "")
                        Dim parts = cleaned.Split("a"c, "@"c)
                        If parts.Length >= 1 Then dkVal = parts(0)
                        If parts.Length >= 2 Then khoangRaiVal = parts(1)
                    End If
                End If
                ' A block with no DKT adds "" to both sets, so it makes the field count as
                ' differing from blocks that do have values.
                dkSet.Add(dkVal)
                khoangRaiSet.Add(khoangRaiVal)

                ' 2. SHT
                shtSet.Add(br.Attribute("KHT"))

                ' 3. Móc: DoubleProperty first, fallback to Attribute
                Dim l4Val = br.DoubleProperty("L4")
                Dim l5Val = br.DoubleProperty("L5")
                ' Same precedence as single mode: positive L4/L5 first, else the M1/M2 text, so
                ' two blocks agree only if their displayed hook strings match exactly.
                mocTraiSet.Add(If(l4Val > 0, l4Val.ToString("0.##"), br.Attribute("M1")))
                mocPhaiSet.Add(If(l5Val > 0, l5Val.ToString("0.##"), br.Attribute("M2")))
                mocTronSet.Add(br.Attribute("M"))
            Next

            ' Chiều dài: L1 + L3 (Dynamic Block properties)
            Dim brFirst As BlockReference = TryCast(tr.GetObject(brIds(0), OpenMode.ForRead), BlockReference)
            Dim l1v = brFirst.DoubleProperty("L1")
            Dim l3v = brFirst.DoubleProperty("L3")

            ' Khoảng rải: D1 + D2
            Dim d1v = brFirst.DoubleProperty("D1")
            Dim d2v = brFirst.DoubleProperty("D2")

            ' Hiện giá trị chung
            txtChieuDai.Text = (l1v + l3v).ToString("0.##") & If(brIds.Count > 1, " (block 1)", "")
            txtKhoangRaiD.Text = (d1v + d2v).ToString("0.##") & If(brIds.Count > 1, " (block 1)", "")
            txtChieuDai.IsEnabled = False
            txtKhoangRaiD.IsEnabled = False

            ' With the combo disabled and cleared, BtnLuu_Click gets no selected type, so
            ' multi-block saves never swap definitions.
            cboLoaiThep.IsEnabled = False ' Giữ nguyên vì loại thép có liên quan đến móc, checkbox ...
            cboLoaiThep.SelectedIndex = -1

            ' Field giống nhau → giữ nguyên | Field khác nhau → để rỗng + disable
            If dkSet.Count = 1 Then
                txtDK.Text = dkSet.First()
                txtDK.IsEnabled = True
            Else
                txtDK.Text = "(nhiều giá trị)"
                txtDK.IsEnabled = False
            End If

            If khoangRaiSet.Count = 1 Then
                txtKhoangRai.Text = khoangRaiSet.First()
                txtKhoangRai.IsEnabled = True
            Else
                txtKhoangRai.Text = "(nhiều giá trị)"
                txtKhoangRai.IsEnabled = False
            End If

            If shtSet.Count = 1 Then
                txtSHT.Text = shtSet.First()
                txtSHT.IsEnabled = True
            Else
                txtSHT.Text = "(nhiều giá trị)"
                txtSHT.IsEnabled = False
            End If

            If mocTraiSet.Count = 1 Then
                txtMocTrai.Text = mocTraiSet.First()
                txtMocTrai.IsEnabled = True
            Else
                txtMocTrai.Text = "(nhiều giá trị)"
                txtMocTrai.IsEnabled = False
            End If
            If mocPhaiSet.Count = 1 Then
                txtMocPhai.Text = mocPhaiSet.First()
                txtMocPhai.IsEnabled = True
            Else
                txtMocPhai.Text = "(nhiều giá trị)"
                txtMocPhai.IsEnabled = False
            End If
            If mocTronSet.Count = 1 Then
                txtMocTron.Text = mocTronSet.First()
                txtMocTron.IsEnabled = True
            Else
                txtMocTron.Text = "(nhiều giá trị)"
                txtMocTron.IsEnabled = False
            End If

            ' Nếu nhiều loại block khác nhau → disable móc
            If loaiSet.Count > 1 Then
                txtMocTrai.IsEnabled = False
                txtMocPhai.IsEnabled = False
                txtMocTron.IsEnabled = False
                statusText.Text = "⚠ " & brIds.Count & " block (" & loaiSet.Count & " loại). Chỉ sửa field giống nhau."
                statusText.Foreground = New Media.SolidColorBrush(CType(Media.ColorConverter.ConvertFromString("#FF9800"), Media.Color))
            Else
                ' The type rules below only disable fields. A hook field that already differs
                ' across blocks stays disabled even if the type allows it.
                Dim loaiStr = loaiSet.First()
                If loaiStr.Contains("THEP-LOAI 1") Then
                    txtMocTrai.IsEnabled = False
                    txtMocPhai.IsEnabled = False
                    txtMocTron.IsEnabled = False
                ElseIf loaiStr.Contains("THEP-LOAI 2") Then
                    ' For type 2, M1/M2 keep the enabled state decided by their sets.
                    txtMocTron.IsEnabled = False
                ElseIf loaiStr.Contains("THEP-LOAI 3") Then
                    txtMocTrai.IsEnabled = False
                    txtMocPhai.IsEnabled = False
                End If
                statusText.Text = "Đã chọn " & brIds.Count & " block. Chỉ sửa field giống nhau."
                statusText.Foreground = New Media.SolidColorBrush(Media.Colors.LimeGreen)
            End If

            ' Save stays available even when every field is disabled; in that case it rewrites
            ' nothing but still reports success.
            btnLuu.IsEnabled = True
            tr.Commit()
        End Using
    End Sub

    ' ====================================================================
    ' NÚT LƯU | Update attributes từ form → reassign block (1 hoặc nhiều block)
    ' ====================================================================
    Private Sub BtnLuu_Click(sender As Object, e As RoutedEventArgs)
        Dim targetIds As New List(Of ObjectId)
        ' Multi-selection takes priority; single mode is used only when the list is empty.
        If _selectedBlockIds.Count > 0 Then
            targetIds.AddRange(_selectedBlockIds)
        ElseIf _selectedBlockId <> ObjectId.Null Then
            targetIds.Add(_selectedBlockId)
        End If

        If targetIds.Count = 0 Then
            statusText.Text = "Chưa chọn block thép!"
            statusText.Foreground = New Media.SolidColorBrush(Media.Colors.Red)
            Exit Sub
        End If

        Try
            Dim doc = Application.DocumentManager.MdiActiveDocument
            ' The panel is modeless, so the document must be locked explicitly before opening
            ' objects for write.
            Using doc.LockDocument()
                Dim db = doc.Database
                Using tr = db.TransactionManager.StartTransaction()
                    For Each brId In targetIds
                        ' All targets share one transaction. An exception on any block skips the
                        ' Commit, and disposing the transaction discards every change, including
                        ' changes to earlier blocks.
                        Dim br As BlockReference = TryCast(tr.GetObject(brId, OpenMode.ForWrite), BlockReference)
                        If br Is Nothing Then Continue For

                        ' ========== 0. TÁI TẠO DKT VALUE TỪ CÁC FIELD ==========
                        ' Format: %%C{đường kính}{a}{khoảng rải} nếu có khoảng rải
                        ' Format: %%C{đường kính} nếu không có khoảng rải
                        Dim dktValue As String = ""
                        If txtDK.IsEnabled OrElse txtKhoangRai.IsEnabled Then
                            Dim currentDk As String = ""
                            Dim currentKhoangRai As String = ""
                            ' The block's current DKT is parsed so that a disabled field can keep
                            ' each block's own value. For example, if diameter 10 is shared and
                            ' edited to 12 while spacing differs, "%%C10a150" becomes "%%C12a150".
                            For Each id As ObjectId In br.AttributeCollection
                                Dim ar As AttributeReference = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
                                If ar IsNot Nothing AndAlso ar.Tag.ToUpper() = "DKT" Then
                                    Dim rawText = ar.TextString
                                    Dim pos = rawText.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                                    If pos >= 0 Then
                                        Dim seg = rawText.Substring(pos)
                                        Dim lPos = seg.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                                        If lPos > 0 Then seg = seg.Substring(0, lPos)
                                        Dim cleaned = seg.Replace("%%C", "").Replace("%%c", "")
                                        Dim parts = cleaned.Split("a"c, "@"c)
                                        If parts.Length >= 1 Then currentDk = parts(0)
                                        If parts.Length >= 2 Then currentKhoangRai = parts(1)
                                    End If
                                    Exit For
                                End If
                            Next

                            ' Col 4: ĐK — dùng UI nếu enabled, fallback to current DKT
                            Dim dkVal = If(txtDK.IsEnabled, txtDK.Text.Trim(), currentDk)
                            Dim khoangRaiVal = If(txtKhoangRai.IsEnabled, txtKhoangRai.Text.Trim(), currentKhoangRai)

                            dktValue = "%%C" & dkVal
                            If khoangRaiVal.Length > 0 Then dktValue &= "a" & khoangRaiVal

                            ' Col 3: số lượng + L   (khi checkbox được tích)
                            If CosoluongThep.IsChecked = True Then
                                ' ===== Tính chiều dài L (giống logic Tao_Thep) =====
                                Dim l1val As Double = br.DoubleProperty("L1")  ' Bên trái
                                Dim l3val As Double = br.DoubleProperty("L3")  ' Bên phải
                                Dim L As Double = l1val + l3val

                                ' Khớp nối / móc uốn / nối chồng theo loại thép
                                Dim rName1 As String = br.RealName().ToUpper()
                                If rName1.Contains("THEP-LOAI 2") Then
                                    Dim l4Moi As Double = br.DoubleProperty("L4")
                                    Dim l5Moi As Double = br.DoubleProperty("L5")
                                    ' An enabled but unparsable hook text makes TryParse set the
                                    ' value to 0, so that hook adds nothing to L.
                                    If txtMocTrai.IsEnabled Then Double.TryParse(txtMocTrai.Text.Trim(), l4Moi)
                                    ' The right-hook text replaces L5 only when both the left and
                                    ' the right fields are enabled; otherwise the stored L5 is
                                    ' used.
                                    If txtMocTrai.IsEnabled AndAlso txtMocPhai.IsEnabled Then Double.TryParse(txtMocPhai.Text.Trim(), l5Moi)
                                    L += l4Moi + l5Moi  ' mocTrai + mocPhai
                                ElseIf rName1.Contains("THEP-LOAI 3") Then
                                    Dim mTron As Double = 0
                                    For Each id3 As ObjectId In br.AttributeCollection
                                        Dim ar3 As AttributeReference = TryCast(tr.GetObject(id3, OpenMode.ForRead), AttributeReference)
                                        If ar3 IsNot Nothing AndAlso ar3.Tag.ToUpper() = "M" Then
                                            ' Type 3 adds the middle hook twice. The value starts
                                            ' from the M attribute and is replaced by the form
                                            ' value when that field is enabled.
                                            Double.TryParse(ar3.TextString, mTron)
                                            Exit For
                                        End If
                                    Next
                                    If txtMocTron.IsEnabled Then Double.TryParse(txtMocTron.Text.Trim(), mTron)
                                    L += 2 * mTron  ' móc uốn trái + phải
                                End If

                                ' Lamtron L to multiple
                                Dim lamtronVal As Integer = 0
                                Try
                                    If Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso
                                       Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso
                                       Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                                        ' The rounding step comes from the LamtronL combo of the
                                        ' bar-creation panel, if that panel exists; a missing or
                                        ' non-numeric value means no rounding.
                                        Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString(), lamtronVal)
                                    End If
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    lamtronVal = 0
                                End Try

                                ' Rounds up to a multiple: L = 3520 with a step of 50 gives
                                ' Ceiling(70.4) = 71 → 3550.
                                If lamtronVal > 0 Then L = Math.Ceiling(L / lamtronVal) * lamtronVal


                                ' =====/ Tính chiều dài L (giống logic Tao_Thep) =====

                                ' Tính số lượng thanh thép (giống logic Tao_Thep cds)
                                Dim d1v As Double = br.DoubleProperty("D1")
                                Dim d2v As Double = br.DoubleProperty("D2")
                                Dim dRai As Double = d1v + d2v
                                Dim khoangRaiVal2 As Double = 0
                                Double.TryParse(khoangRaiVal, khoangRaiVal2)
                                Dim soLuongThanh As Integer = 0
                                ' Count = ceil(spread / spacing) + 1. For example, 2000 / 200
                                ' gives 11 and 2050 / 200 gives 12. A spacing of zero or a
                                ' non-numeric spacing gives 0.
                                If khoangRaiVal2 > 0 Then soLuongThanh = CInt(Math.Ceiling(dRai / khoangRaiVal2)) + 1
                                ' L is printed without decimals, giving for example
                                ' "11%%C10a200-L=3550".
                                dktValue = soLuongThanh.ToString() & dktValue & "-L=" & L.ToString("0")

                            End If

                            ' If the form and the block both have no diameter or spacing, DKT is
                            ' left unchanged instead of being set to a bare "%%C".
                            If dkVal.Length = 0 AndAlso khoangRaiVal.Length = 0 AndAlso currentDk.Length = 0 AndAlso currentKhoangRai.Length = 0 Then dktValue = ""

                        End If

                        ' ========== 1. LOẠI THÉP → LẤY SHT ==========
                        Dim loaiThepNames As String() = {"THEP-LOAI 1", "THEP-LOAI 2", "THEP-LOAI 3"}
                        Dim selectedLoai As String = ""
                        ' The index maps to a definition name only while the combo is enabled,
                        ' which happens only in single-block mode.
                        If cboLoaiThep.IsEnabled AndAlso cboLoaiThep.SelectedIndex >= 0 Then
                            selectedLoai = loaiThepNames(cboLoaiThep.SelectedIndex)
                        End If

                        ' A change is detected by a case-insensitive substring test against the
                        ' originally loaded name, so picking the type the block already has does
                        ' nothing.
                        Dim typeChanged As Boolean = (selectedLoai.Length > 0 AndAlso
                                                      Not _originalBlockName.ToUpper().Contains(selectedLoai.ToUpper()))

                        If typeChanged Then
                            ' If the definition is not in the drawing, Khoi_Tao_vallavan runs and
                            ' the search repeats. If it is still missing, the block keeps its
                            ' current definition.
                            Dim bRecId As ObjectId = Tbls.Search(db, selectedLoai, Tbls.TBType.Block)
                            If bRecId = ObjectId.Null Then Call mdl_setup_vallavan.Khoi_Tao_vallavan()
                            bRecId = Tbls.Search(db, selectedLoai, Tbls.TBType.Block)

                            If bRecId <> ObjectId.Null Then
                                ' Pointing the reference at another definition changes its type in
                                ' place and keeps the same ObjectId; RecordGraphicsModified marks
                                ' it for redraw.
                                br.BlockTableRecord = bRecId
                                br.RecordGraphicsModified(True)
                                Dim att = br.Initial(tr, db)
                            End If
                        End If

                        ' ========== 2. CẬP NHẬT ATTRIBUTES ==========
                        For Each att2 As ObjectId In br.AttributeCollection
                            Dim ar As AttributeReference = TryCast(tr.GetObject(att2, OpenMode.ForWrite), AttributeReference)
                            If ar Is Nothing OrElse ar.IsConstant Then Continue For

                            Select Case ar.Tag.ToUpper()
                                Case "DKT"
                                    ' Each tag is written only when its source field is enabled,
                                    ' so disabled placeholders and differing values are preserved
                                    ' per block.
                                    If dktValue.Length > 0 Then
                                        ar.TextString = dktValue
                                    End If
                                Case "KHT"
                                    If txtSHT.IsEnabled Then
                                        ar.TextString = txtSHT.Text.Trim()
                                    End If
                                Case "M1"
                                    If txtMocTrai.IsEnabled Then
                                        ar.TextString = txtMocTrai.Text.Trim()
                                    End If
                                Case "M2"
                                    If txtMocPhai.IsEnabled Then
                                        ar.TextString = txtMocPhai.Text.Trim()
                                    End If
                                Case "M"
                                    If txtMocTron.IsEnabled Then
                                        ar.TextString = txtMocTron.Text.Trim()
                                    End If
                            End Select
                        Next

                        ' ========== 3. UPDATE MÓC (DynamicBlock DoubleProperty) ==========
                        If txtMocTrai.IsEnabled Then
                            Dim mTrai As Double = 0
                            Dim mPhai As Double = br.DoubleProperty("L5")
                            Double.TryParse(txtMocTrai.Text.Trim(), mTrai)
                            If txtMocPhai.IsEnabled Then Double.TryParse(txtMocPhai.Text.Trim(), mPhai)
                            br.SetPros("L4", mTrai, "L5", mPhai)
                        End If

                        ' Cập nhật tên gốc
                        If typeChanged Then _originalBlockName = selectedLoai

                    Next ' block tiếp theo
                    tr.Commit()
                End Using
            End Using

            statusText.Text = "✅ Đã lưu " & targetIds.Count & " block thành công!"
            statusText.Foreground = New Media.SolidColorBrush(Media.Colors.LimeGreen)
        Catch ex As System.Exception
            statusText.Text = "❌ Lỗi: " & ex.Message
            statusText.Foreground = New Media.SolidColorBrush(Media.Colors.Red)
        End Try
    End Sub

    Private Sub btnChonThepCanChuyen_Click(sender As Object, e As RoutedEventArgs)
        ' Đọc trạng thái checkbox → quyết định chuyển sang format SL+L hay format gốc
        _flagThemSoLuong = CosoluongThep.IsChecked = True

        Dim doc = Application.DocumentManager.MdiActiveDocument
        doc.SendStringToExecute("CHONTHEP_CANCHUYEN_VALLAVAN ", True, False, False)
    End Sub

    ''' <summary>
    ''' Shared between the panel and the command: True adds count and length, False strips them.
    ''' </summary>
    Private Shared _flagThemSoLuong As Boolean = False

    ' ====================================================================
    ' COMMAND: CHONTHEP_CANCHUYEN_VALLAVAN
    ' Chọn nhiều thanh thép → chuyển qua lại giữa 2 format DKT:
    '   Format SL+L:  {N}%%C{dk}a{khoangRai}-L={chieuDai}
    '   Format gốc:   %%C{dk}a{khoangRai}
    ' Quyết định dựa trên _flagThemSoLuong (checkbox cosoluongThep)
    '   checked   → thêm {N} + L
    '   unchecked → xóa số lượng {N} và -L=
    ' ====================================================================
    <CommandMethod("CHONTHEP_CANCHUYEN_VALLAVAN")>
    Public Shared Sub ChonThepCanChuyen_VALLAVAN_cmd()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db As Database = doc.Database

        Dim filter = New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "INSERT")})
        Dim opts = New PromptSelectionOptions()
        If _flagThemSoLuong Then
            opts.MessageForAdding = ControlChars.Lf & "Chọn các thanh thép cần chuyển sang SL+L (Enter để kết thúc): "
        Else
            opts.MessageForAdding = ControlChars.Lf & "Chọn các thanh thép cần chuyển về format gốc (Enter để kết thúc): "
        End If
        ' Unlike EDITTHEP_VALLAVAN, this command uses a custom prompt, and non-steel inserts are
        ' filtered out in the loop rather than first collected.
        Dim kq = ed.GetSelection(opts, filter)
        If kq.Status <> PromptStatus.OK Then Exit Sub

        Dim soLuongChuyen As Integer = 0
        ' Runs as a registered command, so it writes without calling LockDocument; all blocks are
        ' committed together.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            For Each selectedObj As Object In kq.Value
                Dim br As BlockReference = TryCast(tr.GetObject(selectedObj.ObjectId, OpenMode.ForWrite), BlockReference)
                If br Is Nothing Then Continue For

                If Not br.RealName().ToLower().Contains("thep-loai") Then Continue For

                ' ===== Đọc DKT hiện tại =====
                Dim dktValue As String = ""
                Dim currentDk As String = ""
                Dim currentKhoangRai As String = ""
                For Each attId As ObjectId In br.AttributeCollection
                    Dim ar As AttributeReference = TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
                    If ar IsNot Nothing AndAlso ar.Tag.ToUpper() = "DKT" Then
                        dktValue = ar.TextString
                        Exit For
                    End If
                Next
                ' Blocks without DKT text are skipped and not counted.
                If dktValue.Length = 0 Then Continue For

                ' ===== Parse currentDk và currentKhoangRai từ format %%C{dk}a{khoangRai} =====
                Dim rawText = dktValue
                Dim pos = rawText.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                If pos < 0 Then Continue For ' Block chưa có format %%C → bỏ qua

                Dim seg = rawText.Substring(pos)
                Dim lPos = seg.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                ' The count prefix and any "-L=" suffix are dropped here, so applying either
                ' direction twice gives the same result.
                If lPos > 0 Then seg = seg.Substring(0, lPos)
                Dim cleaned = seg.Replace("%%C", "").Replace("%%c", "")
                Dim parts = cleaned.Split("a"c, "@"c)
                If parts.Length >= 1 Then currentDk = parts(0)
                If parts.Length >= 2 Then currentKhoangRai = parts(1)

                ' ===== Xây dktValue mới theo flag quyết định =====
                Dim newDktValue As String = ""
                ' Length and count are recalculated from the block's stored properties only;
                ' nothing from the form is used except the LamtronL step.
                If _flagThemSoLuong Then
                    ' Format SL+L: {N}%%C{dk}a{khoangRai}-L={chieuDai}

                    ' Tính chiều dài L (giống logic Tao_Thep)
                    Dim l1val As Double = br.DoubleProperty("L1")
                    Dim l3val As Double = br.DoubleProperty("L3")
                    Dim L As Double = l1val + l3val

                    ' Khớp nối / móc uốn / nối chồng theo loại thép
                    Dim rName1 As String = br.RealName().ToUpper()
                    If rName1.Contains("THEP-LOAI 2") Then
                        ' Type 2 adds both hook properties directly, with no fallback to the M1/M2
                        ' attributes.
                        L += br.DoubleProperty("L4") + br.DoubleProperty("L5")
                    ElseIf rName1.Contains("THEP-LOAI 3") Then
                        Dim mTron As Double = 0
                        For Each id3 As ObjectId In br.AttributeCollection
                            Dim ar3 As AttributeReference = TryCast(tr.GetObject(id3, OpenMode.ForRead), AttributeReference)
                            If ar3 IsNot Nothing AndAlso ar3.Tag.ToUpper() = "M" Then
                                Double.TryParse(ar3.TextString, mTron)
                                Exit For
                            End If
                        Next
                        L += 2 * mTron
                    End If

                    ' Lamtron L to multiple
                    Dim lamtronVal As Integer = 0
                    Try
                        If Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso
                           Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso
                           Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                            Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString(), lamtronVal)
                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        lamtronVal = 0
                    End Try
                    ' Same rounding as in Save: with a step of 100, L = 3520 becomes 3600.
                    If lamtronVal > 0 Then L = Math.Ceiling(L / lamtronVal) * lamtronVal

                    ' Tính số lượng thanh thép (giống logic Tao_Thep cds)
                    Dim d1v As Double = br.DoubleProperty("D1")
                    Dim d2v As Double = br.DoubleProperty("D2")
                    Dim dRai As Double = d1v + d2v
                    Dim krVal As Double = 0
                    Double.TryParse(currentKhoangRai, krVal)
                    Dim soLuongThanh As Integer = 0
                    If krVal > 0 Then soLuongThanh = CInt(Math.Ceiling(dRai / krVal)) + 1

                    ' Example: DKT "%%C10a200", D1 + D2 = 1000, L = 3500 and no rounding give
                    ' ceil(5) + 1 = 6, so the text becomes "6%%C10a200-L=3500". An "@" separator
                    ' is written back as "a".
                    newDktValue = soLuongThanh.ToString() & "%%C" & currentDk
                    If currentKhoangRai.Length > 0 Then newDktValue &= "a" & currentKhoangRai
                    newDktValue &= "-L=" & L.ToString("0")
                Else
                    ' Format gốc: %%C{dk}a{khoangRai}
                    newDktValue = "%%C" & currentDk
                    If currentKhoangRai.Length > 0 Then newDktValue &= "a" & currentKhoangRai
                End If

                ' ===== Ghi vào attribute =====
                For Each attId2 As ObjectId In br.AttributeCollection
                    Dim ar As AttributeReference = TryCast(tr.GetObject(attId2, OpenMode.ForWrite), AttributeReference)
                    If ar IsNot Nothing AndAlso ar.Tag.ToUpper() = "DKT" Then
                        ar.TextString = newDktValue
                        Exit For
                    End If
                Next

                ' Counts blocks whose DKT was rewritten, including those whose text did not
                ' change.
                soLuongChuyen += 1
            Next
            tr.Commit()
        End Using

        If _flagThemSoLuong Then
            ed.WriteMessage(ControlChars.Lf & "✅ Đã chuyển " & soLuongChuyen & " thanh thép sang hiển thị số lượng + chiều dài.")
        Else
            ed.WriteMessage(ControlChars.Lf & "✅ Đã chuyển " & soLuongChuyen & " thanh thép về format gốc (không số lượng).")
        End If
    End Sub

End Class
