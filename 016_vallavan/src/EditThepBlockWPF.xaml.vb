' Lets the user edit steel-bar block references in AutoCAD, either one at a time or several at
' once, through a palette panel. Blocks reach the panel through the EDITTHEP_VALLAVAN command,
' which keeps only references whose name contains "thep-loai" and passes them to LoadBlockInfo or
' LoadMultiBlockInfo. Those methods read the DKT, KHT and hook attributes and the L/D dynamic
' properties into the text boxes, and enable only the fields that may safely be written.
' BtnLuu_Click then writes the enabled fields back to every target block in one transaction. A
' second command rewrites the DKT text of chosen blocks, adding or removing the bar count and
' length, according to a shared flag that the panel's button sets first.
Imports System.Windows
Imports System.Windows.Media
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam

Partial Public Class EditThepBlockWPF
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Shared so that the static CHONTHEP_CANCHUYEN_VALLAVAN command, which has no panel instance,
    ''' can read the checkbox state. btnChonThepCanChuyen_Click copies the checkbox into it before
    ''' queuing the command, so the command always uses the value from the last button click and
    ''' stays False if the button was never used.
    ''' </summary>
    Private Shared _flagThemSoLuong As Boolean = False

    ' Track block hiện tại đang sửa (single mode)
    Private _selectedBlockId As ObjectId = ObjectId.Null
    ' Track nhiều block đang sửa (multi mode)
    Private _selectedBlockIds As New List(Of ObjectId)
    ' Original block name
    Private _originalBlockName As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
    End Sub

    Private Sub cboLoaiThep_DropDownOpened(sender As Object, e As EventArgs)
        ' Closes the dropdown list as soon as it opens, so the list of bar types never stays open
        ' for picking.
        cboLoaiThep.IsDropDownOpen = False
    End Sub

    ' Event handler cho nút Chọn Nhiều
    Private Sub BtnChonNhieu_Click(sender As Object, e As RoutedEventArgs)
        ' Gọi command mới EDITTHEP_VALLAVAN
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter, so the queued command runs as soon as AutoCAD is idle
        ' rather than inside this UI event.
        doc.SendStringToExecute("EDITTHEP_VALLAVAN ", True, False, False)
    End Sub

    ' Command mới: EDITTHEP_VALLAVAN - Chọn 1 hoặc nhiều block thép
    <CommandMethod("EDITTHEP_VALLAVAN")>
    Public Shared Sub EditThepNhieu_VALLAVAN_cmd()
        ' Runs as a registered command, so it works on the active document. The panel does not
        ' need to be open beforehand.
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        ' Filter: chỉ block reference
        Dim filter As New SelectionFilter(
        New TypedValue() {
            New TypedValue(0, "INSERT")
        })

        ' DXF group 0 = "INSERT" limits the pick to block references. The name check follows
        ' below, because the selection filter here does not test block names.
        Dim res = ed.GetSelection(filter)
        If res.Status <> PromptStatus.OK Then Return

        ' Lọc chỉ giữ block có tên chứa "thep-loai"
        Dim filteredIds As New List(Of ObjectId)

        Using tr = db.TransactionManager.StartTransaction()
            For Each selObj In res.Value
                Dim br = TryCast(tr.GetObject(selObj.ObjectId, OpenMode.ForRead), BlockReference)
                ' RealName is compared in lower case, so "THEP-LOAI 2" and "thep-loai 2" both
                ' pass.
                If br IsNot Nothing AndAlso br.RealName().ToLower().Contains("thep-loai") Then
                    filteredIds.Add(selObj.ObjectId)
                End If
            Next
            ' The transaction only reads, and it is committed to close it normally.
            tr.Commit()
        End Using

        ' Reached when nothing picked is a steel block. The palette is then not shown.
        If filteredIds.Count = 0 Then
            ed.WriteMessage(vbLf & "Không tìm thấy block thép!")
            Return
        End If

        ' Dispatch: Show palette → EditThepBlockWPF → LoadBlockInfo / LoadMultiBlockInfo
        If Tao_Thep.MyCommands._EditThepBlockWPF Is Nothing Then
            ' Creates the shared panel instance on first use. Later runs reuse the same instance,
            ' so its fields and selection state persist between commands.
            Tao_Thep.MyCommands._EditThepBlockWPF = New EditThepBlockWPF()
        End If
        Tao_Thep.MyCommands.ShowFGCPaletteSet()
        ' Brings the palette tab at index 3 to the front before the panel is filled.
        Tao_Thep.MyCommands.t1palette.Activate(3)

        ' A single block goes to single mode, so the type combo box and the per-type hook rules
        ' apply. Two or more blocks go to multi mode, where only fields with identical values stay
        ' editable.
        If filteredIds.Count = 1 Then
            Tao_Thep.MyCommands._EditThepBlockWPF.LoadBlockInfo(filteredIds(0))
        Else
            Tao_Thep.MyCommands._EditThepBlockWPF.LoadMultiBlockInfo(filteredIds)
        End If
    End Sub


    ''' <summary>
    ''' Resets both selection trackers and disables every editable field and the save button. With
    ''' no targets and all fields disabled, BtnLuu_Click then has nothing to write.
    ''' </summary>
    Private Sub ClearAll()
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
        Dim okban As New Active_main
        ' If the check on the Active_main instance fails, that instance is shown as a modal dialog
        ' and no statistics are produced.
        If Not okban.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(okban)
            Exit Sub
        End If

        ' Yes asks ThongKeThepSanNew to renumber the bar marks. No keeps the existing marks.
        Dim result As MessageBoxResult = System.Windows.MessageBox.Show("Bạn có muốn đánh lại số hiệu thép không?", "Thống kê thép sàn", MessageBoxButton.YesNo, MessageBoxImage.Question)
        Dim isDanhLai As Boolean = (result = MessageBoxResult.Yes)

        ' The name and quantity text come from the beam-plan panel held in
        ' Mat_Bang_Dam.MyCommands, not from this panel. A table is drawn only when the result list
        ' has items.
        Dim lst = clsThepCoKhoangRai.ThongKeThepSanNew(Mat_Bang_Dam.MyCommands.taodamwpf.TenCK.Text, Mat_Bang_Dam.MyCommands.taodamwpf.SoluongCK.Text, isDanhLai)
        If lst.Any Then Mat_Bang_Dam.TongHopBlockSteels.DrawTable(lst)
    End Sub

    ''' <summary>
    ''' Single-mode loader. It clears the multi list first, so BtnLuu_Click falls through to
    ''' _selectedBlockId. It reads the working database without locking, because it only reads.
    ''' </summary>
    Public Sub LoadBlockInfo(brId As ObjectId)
        ' Single mode
        _selectedBlockIds.Clear()
        _selectedBlockId = brId

        ' A null id empties the panel instead of showing stale values from the previous block.
        If brId = ObjectId.Null Then
            ClearAll()
            Return
        End If

        Dim currentDb = HostApplicationServices.WorkingDatabase
        Using tr = currentDb.TransactionManager.StartTransaction()
            Dim br = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
            If br Is Nothing Then
                ClearAll()
                tr.Commit()
                Return
            End If

            ' Kept as the reference point for type changes. BtnLuu_Click swaps the definition only
            ' when the combo box names a type that this string does not contain.
            Dim blockName = br.RealName()
            _originalBlockName = blockName

            ' Set ComboBox
            If blockName.ToUpper().Contains("THEP-LOAI 1") Then
                ' Combo box index 0, 1 and 2 match the blockNames array in BtnLuu_Click, so the
                ' order of the three items must stay the same. A name matching none of the three
                ' leaves the previous selection unchanged.
                cboLoaiThep.SelectedIndex = 0
            ElseIf blockName.ToUpper().Contains("THEP-LOAI 2") Then
                cboLoaiThep.SelectedIndex = 1
            ElseIf blockName.ToUpper().Contains("THEP-LOAI 3") Then
                cboLoaiThep.SelectedIndex = 2
            End If
            cboLoaiThep.IsEnabled = True

            ' Parse phần tử + khoảng rải từ DKT (format: %%C...a@... hoặc %%C...a...-L=...)
            Dim dktValue = br.Attribute("DKT", Nothing)
            Dim elementStr As String = ""
            Dim spacingStr As String = ""
            If dktValue.Length > 0 Then
                ' Parses DKT. For "%%C10a200", afterC is "%%C10a200" and the split gives element
                ' "10" and spacing "200". For "6%%C10a200-L=3550", the text starts at index 1 (the
                ' leading count 6 is dropped), "-L=3550" is cut off, and the same "10" and "200"
                ' result. "%%C" is AutoCAD's diameter-symbol code.
                Dim idx = dktValue.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                If idx >= 0 Then
                    Dim afterC = dktValue.Substring(idx)
                    Dim iLP = afterC.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                    If iLP > 0 Then afterC = afterC.Substring(0, iLP)
                    Dim raw = afterC.Replace("%%C", "").Replace("%%c", "")
                    ' Splits on lower-case 'a' or '@', so "%%C10@200" also yields "10" and "200".
                    ' A DKT without a separator gives an element only and an empty spacing.
                    Dim parts = raw.Split("a"c, "@"c)
                    If parts.Length >= 1 Then elementStr = parts(0)
                    If parts.Length >= 2 Then spacingStr = parts(1)
                End If
            End If

            Dim sht = br.Attribute("KHT", Nothing)
            Dim l4Val = br.DoubleProperty("L4", 0)
            Dim l5Val = br.DoubleProperty("L5", 0)
            ' Shows the L4 dynamic property when it is positive, for example L4 = 150 displays
            ' "150". Otherwise it falls back to the M1 attribute text. The right hook uses L5 and
            ' M2 in the same way.
            Dim mocTraiStr = If(l4Val > 0, l4Val.ToString("0.##"), br.Attribute("M1", Nothing))
            Dim mocPhaiStr = If(l5Val > 0, l5Val.ToString("0.##"), br.Attribute("M2", Nothing))
            Dim mocTronStr = br.Attribute("M", Nothing)

            ' Tính chiều dài = L1 + L3
            Dim l1Val = br.DoubleProperty("L1", 0)
            Dim l3Val = br.DoubleProperty("L3", 0)
            ' Display only. For L1 = 3000 and L3 = 500 the box shows "3500". The "0.##" format
            ' drops trailing zeros, so 3500.5 shows "3500.5".
            txtChieuDai.Text = (l1Val + l3Val).ToString("0.##")

            ' Tính khoảng rải ngoài = D1 + D2
            Dim d1Val = br.DoubleProperty("D1", 0)
            Dim d2Val = br.DoubleProperty("D2", 0)
            txtKhoangRaiD.Text = (d1Val + d2Val).ToString("0.##")

            ' Set text
            txtSHT.Text = sht
            txtDK.Text = elementStr
            txtKhoangRai.Text = spacingStr
            txtMocTrai.Text = mocTraiStr
            txtMocPhai.Text = mocPhaiStr
            txtMocTron.Text = mocTronStr

            ' Enable textbox
            txtSHT.IsEnabled = True
            ' The length and outer-spacing boxes are never enabled here, so only SHT, diameter,
            ' spacing and the hooks can be edited.
            txtDK.IsEnabled = True
            txtKhoangRai.IsEnabled = True
            btnLuu.IsEnabled = True

            ' Enable/disable mộc theo loại
            Dim bn = blockName.ToUpper()
            ' Type 1 has no editable hooks, type 2 uses the left and right hooks (written to M1/M2
            ' and L4/L5), and type 3 uses only the round hook M.
            If bn.Contains("THEP-LOAI 1") Then
                txtMocTrai.IsEnabled = False
                txtMocPhai.IsEnabled = False
                txtMocTron.IsEnabled = False
            ElseIf bn.Contains("THEP-LOAI 2") Then
                txtMocTrai.IsEnabled = True
                txtMocPhai.IsEnabled = True
                txtMocTron.IsEnabled = False
            ElseIf bn.Contains("THEP-LOAI 3") Then
                txtMocTrai.IsEnabled = False
                txtMocPhai.IsEnabled = False
                txtMocTron.IsEnabled = True
            End If

            statusText.Text = "Đã tải thông tin block. Sửa và ấn Lưu để cập nhật."
            statusText.Foreground = New SolidColorBrush(Colors.LimeGreen)

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Multi-mode loader. For each field it collects the distinct values across all blocks. A field
    ''' is editable only when every block holds the same value, and it shows "(nhiều giá trị)"
    ''' otherwise, so BtnLuu_Click never overwrites differing values with placeholder text.
    ''' </summary>
    Public Sub LoadMultiBlockInfo(brIds As List(Of ObjectId))
        ' Multi mode
        _selectedBlockIds = brIds
        ' Nulling the single id makes BtnLuu_Click use the list, since it checks the list first.
        _selectedBlockId = ObjectId.Null

        If brIds Is Nothing OrElse brIds.Count = 0 Then
            ClearAll()
            Return
        End If

        Dim currentDb = HostApplicationServices.WorkingDatabase
        Using tr = currentDb.TransactionManager.StartTransaction()
            Dim blockNames As New HashSet(Of String)
            For Each brId In brIds
                Dim br = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
                If br IsNot Nothing Then
                    ' Upper-cased names are collected so that blocks of the same type compare
                    ' equal regardless of case. Their count decides below whether hook fields may
                    ' stay enabled.
                    blockNames.Add(br.RealName().ToUpper())
                End If
            Next

            ' Thu thập giá trị từng attribute qua các block
            Dim dkValues As New HashSet(Of String)
            Dim krValues As New HashSet(Of String)
            Dim shtValues As New HashSet(Of String)
            Dim mocTraiValues As New HashSet(Of String)
            Dim mocPhaiValues As New HashSet(Of String)
            Dim mocTronValues As New HashSet(Of String)

            ' Thu thập giá trị từng attribute qua các block (DKT format: %%C...a@...)
            For Each brId In brIds
                Dim br = TryCast(tr.GetObject(brId, OpenMode.ForRead), BlockReference)
                If br Is Nothing Then Continue For

                Dim dktValue = br.Attribute("DKT", Nothing)
                Dim elementStr As String = ""
                Dim spacingStr As String = ""
                If dktValue.Length > 0 Then
                    Dim idx = dktValue.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                    If idx >= 0 Then
                        Dim afterC = dktValue.Substring(idx)
                        Dim iLP = afterC.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                        If iLP > 0 Then afterC = afterC.Substring(0, iLP)
                        Dim raw = afterC.Replace("%%C", "").Replace("%%c", "")
                        Dim parts = raw.Split("a"c, "@"c)
                        If parts.Length >= 1 Then elementStr = parts(0)
                        If parts.Length >= 2 Then spacingStr = parts(1)
                    End If
                End If

                ' An empty string is a value too. For example, one block with spacing "200" and
                ' one with none give two distinct entries, and the spacing field is locked.
                dkValues.Add(elementStr)
                krValues.Add(spacingStr)
                shtValues.Add(br.Attribute("KHT", Nothing))
                Dim l4Val = br.DoubleProperty("L4", 0)
                Dim l5Val = br.DoubleProperty("L5", 0)
                ' Uses the same L4-or-M1 rule as single mode, so the displayed text and the
                ' compared text match.
                mocTraiValues.Add(If(l4Val > 0, l4Val.ToString("0.##"), br.Attribute("M1", Nothing)))
                mocPhaiValues.Add(If(l5Val > 0, l5Val.ToString("0.##"), br.Attribute("M2", Nothing)))
                mocTronValues.Add(br.Attribute("M", Nothing))
            Next

            ' Lấy block đầu tiên để hiển thị chiều dài và khoảng rải ngoài
            Dim firstBlock = TryCast(tr.GetObject(brIds(0), OpenMode.ForRead), BlockReference)
            ' Length and outer spacing are shown only for the first id in the list and are marked
            ' "(block 1)" when several are selected. They stay disabled because the blocks may
            ' differ.
            Dim l1 = firstBlock.DoubleProperty("L1", 0)
            Dim l3 = firstBlock.DoubleProperty("L3", 0)
            Dim d1 = firstBlock.DoubleProperty("D1", 0)
            Dim d2 = firstBlock.DoubleProperty("D2", 0)
            txtChieuDai.Text = (l1 + l3).ToString("0.##") & If(brIds.Count > 1, " (block 1)", "")
            txtKhoangRaiD.Text = (d1 + d2).ToString("0.##") & If(brIds.Count > 1, " (block 1)", "")
            txtChieuDai.IsEnabled = False
            txtKhoangRaiD.IsEnabled = False

            ' Disable ComboBox cho multi
            cboLoaiThep.IsEnabled = False
            ' The type combo box is disabled in multi mode. As a result, the changedType test in
            ' BtnLuu_Click is always False for a multi selection and no definition is swapped.
            cboLoaiThep.SelectedIndex = -1

            ' Set fields: đường kính
            If dkValues.Count = 1 Then
                ' The First() of a one-element HashSet is the single shared value.
                txtDK.Text = dkValues.First()
                txtDK.IsEnabled = True
            Else
                txtDK.Text = "(nhiều giá trị)"
                txtDK.IsEnabled = False
            End If

            ' khoảng rải
            If krValues.Count = 1 Then
                txtKhoangRai.Text = krValues.First()
                txtKhoangRai.IsEnabled = True
            Else
                txtKhoangRai.Text = "(nhiều giá trị)"
                txtKhoangRai.IsEnabled = False
            End If

            ' số hiệu thép
            If shtValues.Count = 1 Then
                txtSHT.Text = shtValues.First()
                txtSHT.IsEnabled = True
            Else
                txtSHT.Text = "(nhiều giá trị)"
                txtSHT.IsEnabled = False
            End If

            ' mocTrai
            If mocTraiValues.Count = 1 Then
                txtMocTrai.Text = mocTraiValues.First()
                txtMocTrai.IsEnabled = True
            Else
                txtMocTrai.Text = "(nhiều giá trị)"
                txtMocTrai.IsEnabled = False
            End If

            ' mocPhai
            If mocPhaiValues.Count = 1 Then
                txtMocPhai.Text = mocPhaiValues.First()
                txtMocPhai.IsEnabled = True
            Else
                txtMocPhai.Text = "(nhiều giá trị)"
                txtMocPhai.IsEnabled = False
            End If

            ' mocTron
            If mocTronValues.Count = 1 Then
                txtMocTron.Text = mocTronValues.First()
                txtMocTron.IsEnabled = True
            Else
                txtMocTron.Text = "(nhiều giá trị)"
                txtMocTron.IsEnabled = False
            End If

            ' Enable fields cho multi
            If blockNames.Count > 1 Then
                ' Có nhiều loại → Disable các ô móc
                txtMocTrai.IsEnabled = False
                ' With mixed types, hook fields are forced off even when their values happen to
                ' agree, because M1/M2/M mean different things per type.
                txtMocPhai.IsEnabled = False
                txtMocTron.IsEnabled = False
                statusText.Text = "⚠ " & brIds.Count & " block (" & blockNames.Count & " loại). Chỉ sửa field giống nhau."
                statusText.Foreground = New SolidColorBrush(System.Windows.Media.ColorConverter.ConvertFromString("#FF9800"))
            Else
                ' Cùng loại → Enable theo loại
                Dim bn = blockNames.First()
                ' Only disables fields. Hook fields left enabled above (values agree) stay enabled
                ' when the type allows them, for example left and right hooks for type 2.
                If bn.Contains("THEP-LOAI 1") Then
                    txtMocTrai.IsEnabled = False
                    txtMocPhai.IsEnabled = False
                    txtMocTron.IsEnabled = False
                ElseIf bn.Contains("THEP-LOAI 2") Then
                    txtMocTron.IsEnabled = False
                ElseIf bn.Contains("THEP-LOAI 3") Then
                    txtMocTrai.IsEnabled = False
                    txtMocPhai.IsEnabled = False
                End If
                statusText.Text = "Đã chọn " & brIds.Count & " block. Chỉ sửa field giống nhau."
                statusText.Foreground = New SolidColorBrush(Colors.LimeGreen)
            End If

            ' Saving stays enabled even when every field is locked. In that case the save changes
            ' nothing apart from the L4/L5 step, which also depends on an enabled field.
            btnLuu.IsEnabled = True

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the panel back to every target block. The enabled state of each field is the rule for
    ''' what gets written: disabled fields are never copied, and each block keeps its own value for
    ''' them.
    ''' </summary>
    Private Sub BtnLuu_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim targets As New List(Of ObjectId)
        ' Only one of the two trackers is ever filled, because each loader clears the other.
        If _selectedBlockIds.Count > 0 Then
            targets.AddRange(_selectedBlockIds)
        ElseIf _selectedBlockId <> ObjectId.Null Then
            targets.Add(_selectedBlockId)
        End If

        If targets.Count = 0 Then
            statusText.Text = "Chưa chọn block thép!"
            statusText.Foreground = New SolidColorBrush(Colors.Red)
            Return
        End If

        Try
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            ' A lock is needed because this runs from a palette event outside a command context.
            ' If an exception occurs, the transaction is disposed without Commit, so no block in
            ' the batch is changed.
            Using docLock = doc.LockDocument()
                Dim db = doc.Database
                Using tr = db.TransactionManager.StartTransaction()
                    For Each brId In targets
                        ' Objects that are not block references are skipped rather than treated as
                        ' errors.
                        Dim br = TryCast(tr.GetObject(brId, OpenMode.ForWrite), BlockReference)
                        If br Is Nothing Then Continue For

                        ' Tạo %%C và DKT từ DK + KR (single và multi đều dùng format cũ %%C...a@...)
                        Dim dkt As String = ""
                        ' Rebuilds DKT only when diameter or spacing is editable. Otherwise dkt
                        ' stays empty and the DKT attribute is left as it is.
                        If txtDK.IsEnabled OrElse txtKhoangRai.IsEnabled Then
                            ' Đọc Đường kính và Khoảng rải từ DKT (vẫn giữ để xác định giá trị khi single)
                            Dim currentD As String = ""
                            Dim currentKR As String = ""
                            ' Reads this block's own diameter and spacing, using the same parse as
                            ' the loaders. These values replace any field that is locked, so in
                            ' multi mode each block keeps its own diameter or spacing.
                            For Each attId As ObjectId In br.AttributeCollection
                                Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
                                If ar Is Nothing Then Continue For
                                If ar.Tag.ToUpper() = "DKT" Then
                                    Dim dktValue = ar.TextString
                                    Dim idx = dktValue.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                                    If idx >= 0 Then
                                        Dim afterC = dktValue.Substring(idx)
                                        Dim iLP = afterC.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                                        If iLP > 0 Then afterC = afterC.Substring(0, iLP)
                                        Dim raw = afterC.Replace("%%C", "").Replace("%%c", "")
                                        Dim parts = raw.Split("a"c, "@"c)
                                        If parts.Length >= 1 Then currentD = parts(0)
                                        If parts.Length >= 2 Then currentKR = parts(1)
                                    End If
                                    Exit For
                                End If
                            Next

                            ' For example, an enabled diameter "12" combined with a locked spacing
                            ' and a block spacing of "150" gives "%%C12a150". The saved text
                            ' always uses 'a' as the separator, even if the original used '@'.
                            Dim dVal = If(txtDK.IsEnabled, txtDK.Text.Trim(), currentD)
                            Dim krVal = If(txtKhoangRai.IsEnabled, txtKhoangRai.Text.Trim(), currentKR)

                            dkt = "%%C" & dVal
                            If krVal.Length > 0 Then dkt &= "a" & krVal

                            ' Tạo L field (số lượng CN1 và chiều dài) khi checkbox được chọn
                            If CosoluongThep.IsChecked = True Then
                                ' Total bar length starts at L1 + L3 and adds hook lengths by
                                ' type. The same rule is used in ChonThepCanChuyen_VALLAVAN_cmd.
                                Dim chieuDaiTong As Double = br.DoubleProperty("L1", 0) + br.DoubleProperty("L3", 0)
                                Dim bnUpper = br.RealName().ToUpper()
                                If bnUpper.Contains("THEP-LOAI 2") Then
                                    Dim l4Moi As Double = br.DoubleProperty("L4", 0)
                                    Dim l5Moi As Double = br.DoubleProperty("L5", 0)
                                    ' If parsing fails, TryParse sets the value to 0 and does not
                                    ' keep the property value. L5 is taken from the text box only
                                    ' when both hook boxes are enabled.
                                    If txtMocTrai.IsEnabled Then Double.TryParse(txtMocTrai.Text.Trim(), l4Moi)
                                    If txtMocTrai.IsEnabled AndAlso txtMocPhai.IsEnabled Then Double.TryParse(txtMocPhai.Text.Trim(), l5Moi)
                                    chieuDaiTong += l4Moi + l5Moi
                                ElseIf bnUpper.Contains("THEP-LOAI 3") Then
                                    Dim mVal As Double = 0
                                    For Each attId As ObjectId In br.AttributeCollection
                                        Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
                                        If ar IsNot Nothing AndAlso ar.Tag.ToUpper() = "M" Then Double.TryParse(ar.TextString, mVal) : Exit For
                                    Next
                                    ' For type 3 both ends get the round hook. For example, L1 +
                                    ' L3 = 3000 with M = 100 gives 3200.
                                    If txtMocTron.IsEnabled Then Double.TryParse(txtMocTron.Text.Trim(), mVal)
                                    chieuDaiTong += 2 * mVal
                                End If
                                Dim lamtronL As Integer = 0
                                Try
                                    ' The rounding step comes from the bar-creation panel, when it
                                    ' exists and has a selection. Otherwise it stays 0 and the
                                    ' length is not rounded.
                                    If Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                                        Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString(), lamtronL)
                                    End If
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    lamtronL = 0
                                End Try
                                ' Rounds the length up to a multiple of the step. For example,
                                ' 3520 with a step of 50 gives Ceiling(70.4) × 50 = 3550.
                                If lamtronL > 0 Then chieuDaiTong = Math.Ceiling(chieuDaiTong / lamtronL) * lamtronL
                                Dim d1Val = br.DoubleProperty("D1", 0), d2Val = br.DoubleProperty("D2", 0)
                                Dim totalHeight = d1Val + d2Val
                                Dim stepVal As Double = 0.0
                                Double.TryParse(krVal, stepVal)
                                Dim soLuongCN1 As Integer = 0
                                ' Bar count is spans plus one. For example, D1 + D2 = 1000 with
                                ' spacing 200 gives Ceiling(5) + 1 = 6. A spacing that is empty,
                                ' non-numeric or zero gives a count of 0.
                                If stepVal > 0 Then soLuongCN1 = CInt(Math.Ceiling(totalHeight / stepVal)) + 1
                                ' Gives a result such as "6%%C10a200-L=3550". The length is
                                ' written with no decimals.
                                dkt = soLuongCN1.ToString() & dkt & "-L=" & chieuDaiTong.ToString("0")
                            End If
                            ' If no diameter or spacing is found anywhere, dkt is emptied even in
                            ' quantity mode, so DKT is left untouched.
                            If dVal.Length = 0 AndAlso krVal.Length = 0 AndAlso currentD.Length = 0 AndAlso currentKR.Length = 0 Then dkt = ""
                        End If

                        ' Detect loại hiện tại (KHÔNG auto đổi block — giữ liên kết vẽ)
                        Dim blockNames() = {
                            "THEP-LOAI 1",
                            "THEP-LOAI 2",
                            "THEP-LOAI 3"}
                        Dim selectedName As String = ""
                        ' The index maps to the same three names as in LoadBlockInfo. A disabled
                        ' combo box (multi or cleared mode) means no type change.
                        If cboLoaiThep.IsEnabled AndAlso cboLoaiThep.SelectedIndex >= 0 Then
                            selectedName = blockNames(cboLoaiThep.SelectedIndex)
                        End If
                        ' Contains is used instead of equality, so a current name that merely
                        ' includes the chosen type name counts as unchanged.
                        Dim changedType As Boolean = selectedName.Length > 0 AndAlso
                                                     Not _originalBlockName.ToUpper().Contains(selectedName.ToUpper())

                        ' Đổi block nếu user chọn loại khác
                        If changedType Then
                            ' If the definition is missing, Khoi_Tao_sxcad is run and the search
                            ' is repeated. If it is still missing, the reference keeps its old
                            ' definition.
                            Dim tblRec = Tbls.Search(db, selectedName, Tbls.TBType.Block)
                            If tblRec = ObjectId.Null Then Khoi_Tao_sxcad()
                            tblRec = Tbls.Search(db, selectedName, Tbls.TBType.Block)
                            If tblRec <> ObjectId.Null Then
                                ' Pointing the reference at the other definition keeps its
                                ' position and links. The graphics are flagged as modified so that
                                ' the new geometry is redrawn.
                                br.BlockTableRecord = tblRec
                                br.RecordGraphicsModified(True)
                                Dim heVar = Mat_Bang_Dam.BlockReferenceExtensions.Initial(br, tr, db)
                            End If
                        End If


                        ' Update attributes
                        For Each attId As ObjectId In br.AttributeCollection
                            Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForWrite), AttributeReference)
                            ' Constant attributes cannot hold per-reference text, so they are
                            ' skipped.
                            If ar Is Nothing OrElse ar.IsConstant Then Continue For

                            ' Tags are compared in upper case. Each tag is overwritten only when
                            ' its source field is enabled, so locked fields and placeholder text
                            ' are never written.
                            Select Case ar.Tag.ToUpper()
                                Case "DKT"
                                    ' DKT = %%C{D}a{KR}, ghi đè khi user muốn đổi
                                    If dkt.Length > 0 Then
                                        ar.TextString = dkt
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

                        ' Cập nhật dynamic properties L4/L5 từ giá trị mộc
                        If txtMocTrai.IsEnabled Then
                            ' Runs only when the left hook is editable, which in single mode means
                            ' type 2. The hook text is also pushed into the L4/L5 dynamic
                            ' properties so that the geometry follows the attribute.
                            Dim mocTraiVal As Double = 0
                            Dim mocPhaiVal As Double = 0
                            Double.TryParse(txtMocTrai.Text.Trim(), mocTraiVal)
                            If txtMocPhai.IsEnabled Then
                                Double.TryParse(txtMocPhai.Text.Trim(), mocPhaiVal)
                            Else
                                ' SetPros sets both properties together, so when the right hook is
                                ' locked its current L5 value is passed back unchanged.
                                mocPhaiVal = br.DoubleProperty("L5", 0)
                            End If
                            br.SetPros("L4", mocTraiVal, "L5", mocPhaiVal)
                        End If

                        ' Cập nhật tên loại nếu đã đổi
                        If changedType Then
                            ' Updating the stored name means a second save with the same combo box
                            ' choice does not swap the definition again.
                            _originalBlockName = selectedName
                        End If
                    Next
                    ' Commits all target blocks at once, so either all of them are saved or none
                    ' are.
                    tr.Commit()
                End Using
            End Using

            statusText.Text = "✅ Đã lưu " & targets.Count & " block thành công!"
            statusText.Foreground = New SolidColorBrush(Colors.LimeGreen)

        Catch ex As System.Exception
            ' The success message is skipped, and the error text is shown in red in the panel.
            statusText.Text = "❌ Lỗi: " & ex.Message
            statusText.Foreground = New SolidColorBrush(Colors.Red)
        End Try
    End Sub

    ' Event handler cho nút "Chọn thép cần chuyển"
    Private Sub btnChonThepCanChuyen_Click(sender As Object, e As RoutedEventArgs)
        ' Must be set before the command is queued, because the command runs later and reads only
        ' this shared flag.
        _flagThemSoLuong = CosoluongThep.IsChecked
        ' Gọi command CHONTHEP_CANCHUYEN_VALLAVAN
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        ' The command is queued, not called directly, so it runs with its own selection prompt in
        ' the document.
        doc.SendStringToExecute("CHONTHEP_CANCHUYEN_VALLAVAN ", True, False, False)
    End Sub

    ' Command chuyển đổi format thép block: thêm/bỏ số lượng
    <CommandMethod("CHONTHEP_CANCHUYEN_VALLAVAN")>
    Public Shared Sub ChonThepCanChuyen_VALLAVAN_cmd()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database

        ' Selection filter: chỉ block reference
        Dim filter As New SelectionFilter(
        New TypedValue() {
            New TypedValue(0, "INSERT")
        })
        ' The prompt wording follows the flag: True converts to count + length, and False strips
        ' back to "%%C…a…".
        Dim opts As New PromptSelectionOptions()
        If _flagThemSoLuong Then
            opts.MessageForAdding = vbLf & "Chọn các thanh thép cần chuyển sang SL+L (Enter để kết thúc): "
        Else
            opts.MessageForAdding = vbLf & "Chọn các thanh thép cần chuyển về format gốc (Enter để kết thúc): "
        End If

        ' The filter allows only block references. The steel-name test is applied per object
        ' below.
        Dim res = ed.GetSelection(opts, filter)
        If res.Status <> PromptStatus.OK Then Return

        Dim count As Integer = 0
        ' Runs as a command, so the document is locked by AutoCAD and no explicit lock is taken
        ' here.
        Using tr = db.TransactionManager.StartTransaction()
            For Each selObj In res.Value
                Dim br = TryCast(tr.GetObject(selObj.ObjectId, OpenMode.ForWrite), BlockReference)
                If br Is Nothing Then Continue For

                Dim bn = br.RealName().ToLower()
                ' Blocks that are not steel blocks are ignored and are not counted.
                If Not bn.Contains("thep-loai") Then Continue For

                ' Đọc DKT hiện tại
                Dim dktValue As String = ""
                For Each attId As ObjectId In br.AttributeCollection
                    Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
                    If ar IsNot Nothing AndAlso ar.Tag.ToUpper() = "DKT" Then
                        dktValue = ar.TextString
                        Exit For
                    End If
                Next
                ' Blocks without a DKT value, or without "%%C" in it, are skipped and left
                ' unchanged.
                If dktValue.Length = 0 Then Continue For

                ' Parse DK và KR từ DKT format %%C...a@... hoặc %%C...a...-L=...
                Dim idx = dktValue.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
                ' The same parse as the panel, so "6%%C10a200-L=3550" and "%%C10a200" both give dk
                ' "10" and kr "200".
                If idx < 0 Then Continue For
                Dim afterC = dktValue.Substring(idx)
                Dim iLP = afterC.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
                If iLP > 0 Then afterC = afterC.Substring(0, iLP)
                Dim raw = afterC.Replace("%%C", "").Replace("%%c", "")
                Dim parts = raw.Split("a"c, "@"c)
                Dim dk As String = ""
                Dim kr As String = ""
                If parts.Length >= 1 Then dk = parts(0)
                If parts.Length >= 2 Then kr = parts(1)
                ' Tính giá trị mới theo checkbox state
                Dim newDktOnly As String = ""

                If _flagThemSoLuong Then
                    ' ===== CHUYỂN SANG FORMAT MỚI (SL + L) =====
                    Dim chieuDaiTong As Double = br.DoubleProperty("L1", 0) + br.DoubleProperty("L3", 0)
                    ' Unlike BtnLuu_Click, hook lengths come only from the block's current L4, L5
                    ' or M values, never from the panel text boxes.
                    Dim bnType = br.RealName().ToUpper()
                    If bnType.Contains("THEP-LOAI 2") Then
                        ' For example, L1 + L3 = 3000 with L4 = 150 and L5 = 150 gives 3300 before
                        ' rounding.
                        chieuDaiTong += br.DoubleProperty("L4", 0) + br.DoubleProperty("L5", 0)
                    ElseIf bnType.Contains("THEP-LOAI 3") Then
                        Dim mVal As Double = 0
                        For Each sid As ObjectId In br.AttributeCollection
                            Dim ar2 = TryCast(tr.GetObject(sid, OpenMode.ForRead), AttributeReference)
                            If ar2 IsNot Nothing AndAlso ar2.Tag.ToUpper() = "M" Then Double.TryParse(ar2.TextString, mVal) : Exit For
                        Next
                        chieuDaiTong += 2 * mVal
                    End If
                    ' Uses the same optional rounding step as BtnLuu_Click. For example, 3300 with
                    ' a step of 100 stays 3300.
                    Dim lamtronL As Integer = 0
                    Try
                        If Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                            Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString(), lamtronL)
                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        lamtronL = 0
                    End Try
                    ' Rounds up to the next multiple. A step of 0 leaves the length as computed.
                    If lamtronL > 0 Then chieuDaiTong = Math.Ceiling(chieuDaiTong / lamtronL) * lamtronL
                    Dim d1Val = br.DoubleProperty("D1", 0), d2Val = br.DoubleProperty("D2", 0)
                    Dim totalHeight = d1Val + d2Val
                    Dim stepVal As Double = 0.0
                    Double.TryParse(kr, stepVal)
                    Dim soLuongCN1 As Integer = 0
                    ' For D1 + D2 = 900 with kr "200", the count is Ceiling(4.5) + 1 = 6. If kr is
                    ' empty, the text becomes "0%%C10-L=…".
                    If stepVal > 0 Then soLuongCN1 = CInt(Math.Ceiling(totalHeight / stepVal)) + 1
                    ' Running this again on already converted text is stable, because the parse
                    ' drops the old count and length before they are rebuilt.
                    newDktOnly = soLuongCN1.ToString() & "%%C" & dk
                    If kr.Length > 0 Then newDktOnly &= "a" & kr
                    newDktOnly &= "-L=" & chieuDaiTong.ToString("0")
                Else
                    ' ===== CHUYỂN VỀ FORMAT GỐC (%%C...a...) =====
                    newDktOnly = "%%C" & dk
                    ' Reverting drops the count and the "-L=" part. For example,
                    ' "6%%C10a200-L=3550" becomes "%%C10a200".
                    If kr.Length > 0 Then newDktOnly &= "a" & kr
                End If

                ' Only the first DKT attribute is rewritten. Other attributes are not touched.
                For Each attId As ObjectId In br.AttributeCollection
                    Dim ar = TryCast(tr.GetObject(attId, OpenMode.ForWrite), AttributeReference)
                    If ar IsNot Nothing AndAlso ar.Tag.ToUpper() = "DKT" Then
                        ar.TextString = newDktOnly
                        Exit For
                    End If
                Next

                ' Counts only blocks that reached a rewrite, so skipped blocks are not included in
                ' the message.
                count += 1
            Next
            tr.Commit()
        End Using

        ' The message names the direction the flag chose and the number of blocks rewritten.
        If _flagThemSoLuong Then
            ed.WriteMessage(vbLf & "✅ Đã chuyển " & count & " thanh thép sang hiển thị số lượng + chiều dài.")
        Else
            ed.WriteMessage(vbLf & "✅ Đã chuyển " & count & " thanh thép về format gốc (không số lượng).")
        End If
    End Sub

End Class
