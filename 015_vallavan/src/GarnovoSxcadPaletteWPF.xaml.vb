Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.IO
Imports System.Linq
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.cmdReadSTables

Partial Public Class GarnovoSxcadPaletteWPF

    Public Shared CurrentInstance As GarnovoSxcadPaletteWPF  ' tham chiếu để gọi từ DialogSX
    Public Shared TyLeShop As Double = 50               ' tỷ lệ bản vẽ, set bởi btnVeShop_Click, đọc bởi DialogSX
    Private _srcBlockName As String = ""   ' tên thép mẫu đã chọn (có thể edit bởi user)
    Private _dstBlockName As String = ""   ' tên thép tham chiếu sxCAD tương ứng
    Private _srcTags As New List(Of String)  ' các tag thuộc tính của thép mẫu (Text1, Text2...)
    Private _suppressDropDown As Boolean = False  ' khi set SelectedItem tự động, không kích hoạt load mapping

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Lưu tham chiếu tĩnh để DialogSX có thể gọi RefreshMappingUI sau khi user chọn thép
        CurrentInstance = Me
        LoadSummaryFromFile()
    End Sub

    ''' <summary>Gửi command string qua SendStringToExecute cho bản vẽ đang mở</summary>
    Private Sub SendCommand(cmd As String)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then
            ' The trailing carriage return submits the command. It runs queued after this handler
            ' returns, and nothing is sent when no drawing is active.
            doc.SendStringToExecute(cmd & vbCr, True, False, False)
        End If
    End Sub

    ''' <summary>Được gọi từ DialogSX sau khi user chọn thép mẫu và thép tham chiếu xong</summary>
    Public Sub RefreshMappingUI(srcName As String, dstName As String,
                                 srcTags As List(Of String), dstTags As List(Of String))
        _srcBlockName = srcName
        _dstBlockName = dstName
        _srcTags = srcTags

        lblSrcBlockName.Text = srcName
        lblDstBlockName.Text = dstName

        ' Đọc mapping cũ từ btk.txt để pre-fill
        Dim existingMap = ReadMappingFromFile(srcName)

        mappingRowsPanel.Children.Clear()
        For i = 0 To dstTags.Count - 1
            Dim dstTag = dstTags(i)
            Dim defaultSrc As String
            ' The default source is chosen in this order: the saved mapping, then the sample tag
            ' at the same position, then empty. For example, with 5 reference tags and 3 sample
            ' tags, rows 4 and 5 start empty unless they were saved before.
            If existingMap.ContainsKey(dstTag) Then
                defaultSrc = existingMap(dstTag)
            ElseIf i < srcTags.Count Then
                defaultSrc = srcTags(i)
            Else
                defaultSrc = ""
            End If
            mappingRowsPanel.Children.Add(BuildMappingRow(srcTags, dstTag, defaultSrc))
        Next
        mappingArea.Visibility = Visibility.Visible
    End Sub

    ''' <summary>Tạo một hàng 3-cột: ComboBox nguồn | khoảng trống | FieldRaw đích</summary>
    Private Function BuildMappingRow(srcTags As List(Of String), dstTag As String, defaultSrc As String) As Grid
        Dim row As New Grid()
        row.Margin = New Thickness(0, 2, 0, 2)
        row.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(1, GridUnitType.Star)})
        row.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(6)})
        row.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(1, GridUnitType.Star)})

        ' Cột trái: ComboBox editable để nhập/chọn Text1...TextN hoặc field text
        Dim cb As New ComboBox()
        cb.IsEditable = True
        cb.ItemsSource = srcTags
        ' Because the box is editable, Text can hold a tag that is not in the source list.
        cb.Text = defaultSrc
        cb.Foreground = Brushes.Black
        cb.FontSize = 11
        cb.Height = 22
        Grid.SetColumn(cb, 0)

        ' Cột đích: hiển thị tên FieldRaw đích (read-only)
        Dim tb As New TextBlock()
        tb.Text = dstTag
        tb.Foreground = Brushes.White
        tb.FontSize = 11
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetColumn(tb, 2)

        ' The ComboBox must be child 0 and the TextBlock child 1, because WriteMappingToFile reads
        ' each row by index.
        row.Children.Add(cb)
        row.Children.Add(tb)
        Return row
    End Function

    Private Sub btnChuyenThep_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("GARNOVO_RUN_SXCAD")
    End Sub

    Private Sub btnChonThep_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("GARNOVO_PICK_SXCAD")
    End Sub

    Private Sub btnChenBTK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("BTK_SXCAD")
    End Sub

    ''' <summary>Thêm mẫu: lưu mapping từ thép nguồn đang đối chiếu</summary>
    Private Sub btnThemMau_Click(sender As Object, e As RoutedEventArgs)
        ' Rows exist only after RefreshMappingUI or LoadMappingForEdit has filled the panel.
        If String.IsNullOrEmpty(_srcBlockName) OrElse mappingRowsPanel.Children.Count = 0 Then
            MsgBox("Vui lòng chọn thép trước (nút 'Thêm mẫu thép').", MsgBoxStyle.Information)
            Return
        End If

        WriteMappingToFile(_srcBlockName, _dstBlockName)
        ' The lookup below runs after _srcBlockName is cleared, so it needs this copy of the name.
        Dim savedName = _srcBlockName       ' bắt giữ TRƯỚC khi reset — closure-safe

        ' Ẩn area và reset tag
        mappingArea.Visibility = Visibility.Collapsed
        _srcBlockName = ""
        _dstBlockName = ""
        _srcTags = New List(Of String)

        LoadSummaryFromFile()

        ' Chọn item vừa thêm để phản ánh trạng thái "đang mở mẫu" mà không load mapping
        Dim saved = cbSavedMappings.Items.OfType(Of MappingEntry)().FirstOrDefault(
            Function(m) m.SrcBlock.Equals(savedName, StringComparison.InvariantCultureIgnoreCase))
        If Not saved Is Nothing Then
            _suppressDropDown = True
            cbSavedMappings.SelectedItem = saved
            _suppressDropDown = False
        End If
    End Sub

    ''' <summary>Khi user chọn item từ dropdown — chỉ LOAD và hiển thị mapping, KHÔNG động chạm file btk.txt</summary>
    Private Sub cbSavedMappings_DropDownClosed(sender As Object, e As EventArgs)
        If _suppressDropDown Then Return
        Dim selected = TryCast(cbSavedMappings.SelectedItem, MappingEntry)
        If selected Is Nothing Then
            mappingArea.Visibility = Visibility.Collapsed
            Return
        End If
        ' Edit mode: load mapping lên UI để sửa / xóa / đóng ngay
        LoadMappingForEdit(selected.SrcBlock, selected.DstBlock)
    End Sub

    ''' <summary>Đọc btk.txt, lấy tất cả cặp có dòng giá trị bắt đầu bằng TH. và hiện trong dropdown</summary>
    Public Sub LoadSummaryFromFile()
        ' The flag stays set for the whole rebuild and is cleared on both exit paths.
        _suppressDropDown = True
        cbSavedMappings.Items.Clear()
        If Not File.Exists(cmdReadSTables.assemblypath) Then
            summaryArea.Visibility = Visibility.Collapsed
            _suppressDropDown = False
            Return
        End If
        Dim lines = File.ReadAllLines(cmdReadSTables.assemblypath)
        Dim seen As New HashSet(Of String)(StringComparer.InvariantCultureIgnoreCase)
        ' Every adjacent line pair is tested, not just even-aligned pairs, so any line followed by
        ' a value starting with "TH." counts as a saved header. The bound Length - 2 keeps lines(i
        ' + 1) in range.
        For i = 0 To lines.Length - 2
            Dim key = lines(i).Trim()
            Dim val = lines(i + 1).Trim()
            If String.IsNullOrEmpty(key) OrElse String.IsNullOrEmpty(val) Then Continue For
            ' Duplicate names are compared case-insensitively and the first one wins, so "TM1" and
            ' "tm1" show as one entry.
            If val.StartsWith("TH.", StringComparison.InvariantCultureIgnoreCase) AndAlso Not seen.Contains(key) Then
                seen.Add(key)
                cbSavedMappings.Items.Add(New MappingEntry() With {.SrcBlock = key, .DstBlock = val})
            End If
        Next
        summaryArea.Visibility = If(cbSavedMappings.Items.Count > 0, Visibility.Visible, Visibility.Collapsed)
        ' Only the first entry is selected here; its mapping is not loaded until the user closes
        ' the dropdown on it.
        If cbSavedMappings.Items.Count > 0 Then cbSavedMappings.SelectedIndex = 0
        _suppressDropDown = False
    End Sub

    ''' <summary>Sửa mẫu: xóa mapping cũ của thép mẫu đang mở rồi lưu mapping mới</summary>
    Private Sub btnSuaMauSel_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(_srcBlockName) OrElse mappingRowsPanel.Children.Count = 0 Then
            MsgBox("Vui lòng mở thép mẫu từ danh sách (chọn trong dropdown) trước khi sửa.", MsgBoxStyle.Information)
            Return
        End If

        Dim editedName = _srcBlockName       ' bắt giữ TRƯỚC khi reset — closure-safe
        ' The old pairs must be deleted before writing, so the appended block is the only one left
        ' under this name.
        DeleteMappingFromFile(editedName)
        WriteMappingToFile(editedName, _dstBlockName)

        ' Ẩn area và reset tag
        mappingArea.Visibility = Visibility.Collapsed
        _srcBlockName = ""
        _dstBlockName = ""
        _srcTags = New List(Of String)

        LoadSummaryFromFile()

        ' Chọn item vừa sửa để phản ánh trạng thái "đang mở mẫu" mà không load mapping
        Dim saved = cbSavedMappings.Items.OfType(Of MappingEntry)().FirstOrDefault(
            Function(m) m.SrcBlock.Equals(editedName, StringComparison.InvariantCultureIgnoreCase))
        If Not saved Is Nothing Then
            _suppressDropDown = True
            cbSavedMappings.SelectedItem = saved
            _suppressDropDown = False
        End If
    End Sub

    ''' <summary>Xóa mẫu: xóa thép mẫu đang chọn trong dropdown</summary>
    Private Sub btnXoaMauSel_Click(sender As Object, e As RoutedEventArgs)
        Dim selected = TryCast(cbSavedMappings.SelectedItem, MappingEntry)
        If selected Is Nothing Then
            MsgBox("Vui lòng chọn thép mẫu từ danh sách.", MsgBoxStyle.Information)
            Return
        End If
        DeleteMappingFromFile(selected.SrcBlock)
        mappingArea.Visibility = Visibility.Collapsed
        _srcBlockName = ""
        _dstBlockName = ""
        _srcTags = New List(Of String)()
        LoadSummaryFromFile()
    End Sub

    ''' <summary>Load mapping cũ vào UI để sửa (lazy: không ghi file). Trigger từ dropdown.</summary>
    Private Sub LoadMappingForEdit(srcBlock As String, dstBlock As String)
        Dim oldMap = ReadMappingFromFile(srcBlock)
        ' When nothing is saved for this name, the fields and the mapping area are left as they
        ' were.
        If oldMap.Count = 0 Then Return

        _srcBlockName = srcBlock
        _dstBlockName = dstBlock
        ' The sample's own tags are not read here, so the choices are only the distinct source
        ' tags already saved.
        Dim srcTags = oldMap.Values.Distinct().ToList()
        _srcTags = srcTags

        lblSrcBlockName.Text = srcBlock
        lblDstBlockName.Text = dstBlock

        mappingRowsPanel.Children.Clear()
        For Each kvp In oldMap
            mappingRowsPanel.Children.Add(BuildMappingRow(srcTags, kvp.Key, kvp.Value))
        Next
        mappingArea.Visibility = Visibility.Visible
    End Sub

    ''' <summary>Ghi mapping (src_dst block + dst_tag: src_tag) vào btk.txt bằng AppendAllLines</summary>
    Private Sub WriteMappingToFile(srcBlock As String, dstBlock As String)
        Dim lines As New List(Of String)
        lines.Add(srcBlock)     ' key dòng 1: tên thép mẫu
        lines.Add(dstBlock)     ' key dòng 2: tên thép tham chiếu sxCAD

        For Each childElem In mappingRowsPanel.Children
            Dim row = TryCast(childElem, Grid)
            If row Is Nothing OrElse row.Children.Count < 2 Then Continue For

            Dim cb = TryCast(row.Children(0), ComboBox)
            Dim tb = TryCast(row.Children(1), TextBlock)
            If cb Is Nothing OrElse tb Is Nothing Then Continue For

            ' Lấy giá trị từ ComboBox (có thể edit bởi user trong trường hợp chưa có Text1..N)
            Dim srcTag As String = If(Not String.IsNullOrEmpty(cb.Text), cb.Text,
                                 If(cb.SelectedItem IsNot Nothing, cb.SelectedItem.ToString(), ""))
            ' Rows with no source tag write no pair, but the two header lines are written anyway.
            If String.IsNullOrEmpty(srcTag) Then Continue For

            ' The stored key is the sample name plus "_" plus the reference tag.
            ' ReadMappingFromFile strips that prefix back off.
            lines.Add(srcBlock & "_" & tb.Text)  ' dst_tag format: nguyen_tenfieldraw_dich
            lines.Add(srcTag)                    ' src_tag value (có thể là Text1 hoặc user-edited text)
        Next

        ' Appending leaves older pairs for the same name in the file, which is why the edit path
        ' deletes first.
        File.AppendAllLines(cmdReadSTables.assemblypath, lines)
        InitDics()
    End Sub

    ''' <summary>Xóa tất cả key-value liên quan đến srcBlock khỏi btk.txt</summary>
    Private Sub DeleteMappingFromFile(srcBlock As String)
        If Not File.Exists(cmdReadSTables.assemblypath) Then Return
        Dim lines = File.ReadAllLines(cmdReadSTables.assemblypath)
        Dim prefix = srcBlock & "_"
        Dim result As New List(Of String)
        Dim i As Integer = 0
        Dim owner As String = ""   ' tên thép mẫu của header gần nhất phía trên
        While i < lines.Length
            Dim key = lines(i).Trim()
            If i < lines.Length - 1 AndAlso lines(i + 1).Trim().StartsWith("TH.", StringComparison.InvariantCultureIgnoreCase) Then owner = key
            If Not String.IsNullOrEmpty(key) AndAlso
               (key.Equals(srcBlock, StringComparison.InvariantCultureIgnoreCase) OrElse
                (owner.Equals(srcBlock, StringComparison.InvariantCultureIgnoreCase) AndAlso
                 key.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase))) Then
                ' The key line and the line after it are dropped together. Unmatched and empty
                ' lines move on by one and are written back untrimmed.
                i += 2  ' bỏ qua cặp key-value này
            Else
                result.Add(lines(i))
                i += 1
            End If
        End While
        File.WriteAllLines(cmdReadSTables.assemblypath, result)
        InitDics()
    End Sub

    ''' <summary>Đọc mapping cũ của srcBlock từ btk.txt (chỉ mapping, không include TH. header)</summary>
    Private Function ReadMappingFromFile(srcBlock As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase)
        If Not File.Exists(cmdReadSTables.assemblypath) Then Return result
        Dim prefix = srcBlock & "_"
        Dim lines = File.ReadAllLines(cmdReadSTables.assemblypath)
        Dim i As Integer = 0
        Dim owner As String = ""   ' tên thép mẫu của header gần nhất phía trên
        ' Stopping at Length - 1 means a trailing key with no value line is ignored.
        While i < lines.Length - 1
            Dim key = lines(i).Trim()
            Dim val = lines(i + 1).Trim()
            ' The header line equals srcBlock exactly, so it never matches the "srcBlock_" prefix
            ' and stays out of the result.
            If val.StartsWith("TH.", StringComparison.InvariantCultureIgnoreCase) Then owner = key
            If owner.Equals(srcBlock, StringComparison.InvariantCultureIgnoreCase) AndAlso
               key.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase) Then
                ' If the same key appears more than once, the later pair overwrites the earlier
                ' one. For example, "TM1_DK" followed by "Text2" gives the entry "DK" -> "Text2".
                result(key.Substring(prefix.Length)) = val  ' dst_tag (FieldRaw) -> src_tag
                ' Step past the value line so it is never read as a key.
                i += 2
            Else
                i += 1
            End If
        End While
        Return result
    End Function

    ''' <summary>Xóa hết thép mẫu: ghi file btk.txt rỗng</summary>
    Private Sub btnXoaHet_Click(sender As Object, e As RoutedEventArgs)
        If MsgBox("Xóa hết tất cả thép mẫu trong file btk.txt?", vbYesNo + vbQuestion, "Xác nhận") <> vbYes Then Return
        ' This leaves an existing but empty file, so LoadSummaryFromFile finds no entries and
        ' hides the list.
        File.WriteAllText(cmdReadSTables.assemblypath, "")
        InitDics()
        mappingArea.Visibility = Visibility.Collapsed
        _srcBlockName = "" : _dstBlockName = "" : _srcTags = New List(Of String)()
        LoadSummaryFromFile()
    End Sub

    ''' <summary>Reset: ghi lại nội dung gốc từ My.Resources.btk</summary>
    Private Sub btnReset_Click(sender As Object, e As RoutedEventArgs)
        If MsgBox("Reset file btk.txt về nguyên gốc sxCAD?", vbYesNo + vbQuestion, "Xác nhận") <> vbYes Then Return
        Dim content = My.Resources.btk
        ' The content has to end with a newline, or the next AppendAllLines would join its first
        ' line onto the last resource line.
        If Not content.EndsWith(Environment.NewLine) Then content &= Environment.NewLine
        File.WriteAllText(cmdReadSTables.assemblypath, content)
        InitDics()
        mappingArea.Visibility = Visibility.Collapsed
        _srcBlockName = "" : _dstBlockName = "" : _srcTags = New List(Of String)()
        LoadSummaryFromFile()
    End Sub

    ' ── Các nút Cân Bằng Sxcad ──────────────────────────────────────────────

    Private Sub btnEDD_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("EDD_SXCAD")
    End Sub

    Private Sub btnXBE_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("XBE_SXCAD")
    End Sub

    Private Sub btnTHT_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("THT_SXCAD")
    End Sub

    Private Sub btnCTT_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("CTT_SXCAD")
    End Sub

    ' ── Vẽ Shop ──────────────────────────────────────────────────────────────

    Private Sub btnVeShop_Click(sender As Object, e As RoutedEventArgs)
        ' Val reads only the leading number with "." as the decimal point. For example, "50" gives
        ' 50 and "1:50" gives 1, while empty or non-numeric text gives 0 and is rejected.
        Dim tyLe As Double = Val(txtTyLe.Text)
        If tyLe <= 0 Then
            MsgBox("Nhập tỷ lệ bản vẽ hợp lệ (ví dụ: 50 cho tỷ lệ 1:50).", MsgBoxStyle.Information)
            Return
        End If
        ' The scale has to be stored before the command is queued, since the command reads
        ' TyLeShop when it runs later.
        TyLeShop = tyLe
        SendCommand("VESHOP_BTK_SXCAD")
    End Sub

End Class
