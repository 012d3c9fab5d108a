' Runs a WPF palette inside AutoCAD that queues drawing commands and edits a text file mapping
' tags from a source block to a destination block. The file at cmdReadSTables.assemblypath is read
' as line pairs: a header pair (source block name, then a destination name starting with "TH.")
' and tag pairs ("source_destinationTag", then the chosen source tag). The summary dropdown lists
' saved headers, and picking one rebuilds editable rows through LoadMappingForEdit. The save,
' edit, delete, clear and reset buttons rewrite the file, call InitDics, hide the editor, clear
' the current block state and reload the summary.
Imports System.Windows
Imports System.Windows.Controls
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class GarnovoSxcadPaletteWPF
    ''' <summary>
    ''' Set on each Loaded event, so it refers to the palette instance loaded most recently.
    ''' </summary>
    Public Shared CurrentInstance As GarnovoSxcadPaletteWPF
    ''' <summary>
    ''' Drawing scale for the shop drawing command; btnVeShop_Click overwrites it with the validated
    ''' text box value before queuing that command.
    ''' </summary>
    Public Shared TyLeShop As Double = 50.0
    Private _srcBlockName As String = ""
    Private _dstBlockName As String = ""
    Private _srcTags As New List(Of String)
    ''' <summary>
    ''' While true, cbSavedMappings_DropDownClosed returns at once; it is raised around code that
    ''' clears, refills or reselects the summary list.
    ''' </summary>
    Private _suppressDropDown As Boolean = False

#Region " Wire button clicks "

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        CurrentInstance = Me
        LoadSummaryFromFile()
    End Sub

    ' Send command to AutoCAD
    Private Sub SendCommand(cmd As String)
        ' With no active document the null-conditional call sends nothing; the trailing carriage
        ' return acts as Enter to submit the command string, and the last three arguments are
        ' activate, wrapUpInactiveDoc and echoCommand.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        doc?.SendStringToExecute(cmd & ChrW(13), True, False, False)
    End Sub

#End Region

#Region " Mapping UI (Phần 2) "

    ''' <summary>Build mapping rows UI.</summary>
    Public Sub RefreshMappingUI(srcName As String, dstName As String,
                                 srcTags As List(Of String), dstTags As List(Of String))
        _srcBlockName = srcName
        _dstBlockName = dstName
        _srcTags = srcTags
        lblSrcBlockName.Text = srcName
        lblDstBlockName.Text = dstName

        ' Saved pairs for this source block, keyed by destination tag, so earlier choices are
        ' restored when the same block is picked again.
        Dim defaultMap = ReadMappingFromFile(srcName)

        mappingRowsPanel.Children.Clear()
        For i As Integer = 0 To dstTags.Count - 1
            Dim dst As String = dstTags(i)
            ' A saved source tag wins; otherwise tags pair by position. Example: destination tags
            ' X, Y, Z with source tags a, b and nothing saved give X←a, Y←b, Z←"" (empty).
            Dim defSrc As String = If(defaultMap.ContainsKey(dst), defaultMap(dst),
                                     If(i < srcTags.Count, srcTags(i), ""))
            Dim row = BuildMappingRow(srcTags, dst, defSrc)
            mappingRowsPanel.Children.Add(row)
        Next
        mappingArea.Visibility = Visibility.Visible
    End Sub

    Private Function BuildMappingRow(srcTags As List(Of String), dstTag As String,
                                      defaultSrc As String) As Grid
        ' Three columns: the source tag combo on the left, a 6-pixel gap, then the destination tag
        ' label; WriteMappingToFile depends on the combo being added first and the label second.
        Dim rowGrid As New Grid()
        rowGrid.Margin = New Thickness(0, 2, 0, 2)
        rowGrid.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(1, GridUnitType.Star)})
        rowGrid.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(6)})
        rowGrid.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = New GridLength(1, GridUnitType.Star)})

        Dim cb As New ComboBox()
        ' Editable, so the user may type a tag not in the list; WriteMappingToFile reads Text
        ' before SelectedItem for this reason.
        cb.IsEditable = True
        cb.ItemsSource = srcTags
        cb.Text = defaultSrc
        cb.Foreground = Media.Brushes.Black
        cb.FontSize = 11
        cb.Height = 22
        Grid.SetColumn(cb, 0)

        Dim tb As New TextBlock()
        tb.Text = dstTag
        tb.Foreground = Media.Brushes.White
        tb.FontSize = 11
        tb.VerticalAlignment = VerticalAlignment.Center
        tb.HorizontalAlignment = HorizontalAlignment.Center
        Grid.SetColumn(tb, 2)

        rowGrid.Children.Add(cb)
        rowGrid.Children.Add(tb)
        Return rowGrid
    End Function

    Private Sub btnChuyenThep_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("GARNOVO_RUN_VALLAVAN")
    End Sub

    Private Sub btnChonThep_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("GARNOVO_PICK_VALLAVAN")
    End Sub

    Private Sub btnChenBTK_Click(sender As Object, e As RoutedEventArgs)
        SendCommand("BTK_VALLAVAN")
    End Sub

    Private Sub btnThemMau_Click(sender As Object, e As RoutedEventArgs)
        ' An editor must be open, either from a pick that called RefreshMappingUI or from a
        ' dropdown selection, otherwise there are no rows to save.
        If Not String.IsNullOrEmpty(_srcBlockName) AndAlso mappingRowsPanel.Children.Count > 0 Then
            ' Appends without deleting first, so a block saved twice leaves two copies: the
            ' summary shows the first header, while ReadMappingFromFile lets later tag pairs
            ' overwrite earlier ones.
            WriteMappingToFile(_srcBlockName, _dstBlockName)
            ' Kept before the state is cleared so the new entry can be reselected after the
            ' summary reloads.
            Dim savedSrc As String = _srcBlockName
            mappingArea.Visibility = Visibility.Collapsed
            _srcBlockName = ""
            _dstBlockName = ""
            _srcTags = New List(Of String)
            LoadSummaryFromFile()
            Dim justSaved = cbSavedMappings.Items.OfType(Of MappingEntry)().
                FirstOrDefault(Function(m) m.SrcBlock.Equals(savedSrc, StringComparison.InvariantCultureIgnoreCase))
            If justSaved IsNot Nothing Then
                _suppressDropDown = True
                cbSavedMappings.SelectedItem = justSaved
                _suppressDropDown = False
            End If
        Else
            MsgBox("Vui lòng chọn thép trước (nút 'Thêm mẫu thép').",
                   MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub cbSavedMappings_DropDownClosed(sender As Object, e As EventArgs)
        If _suppressDropDown Then Exit Sub
        ' A null selection (nothing chosen) hides the editor instead of loading rows.
        Dim selected = TryCast(cbSavedMappings.SelectedItem, MappingEntry)
        If selected Is Nothing Then
            mappingArea.Visibility = Visibility.Collapsed
        Else
            LoadMappingForEdit(selected.SrcBlock, selected.DstBlock)
        End If
    End Sub

#End Region

#Region " Saved Mappings Summary (Phần 3) "

    Public Sub LoadSummaryFromFile()
        _suppressDropDown = True
        cbSavedMappings.Items.Clear()
        ' A missing file means nothing is saved, so the summary area is hidden and the flag is
        ' reset before returning.
        If Not IO.File.Exists(cmdReadSTables.assemblypath) Then
            summaryArea.Visibility = Visibility.Collapsed
            _suppressDropDown = False
            Exit Sub
        End If
        Dim lines = IO.File.ReadAllLines(cmdReadSTables.assemblypath)
        Dim seen As New HashSet(Of String)(System.StringComparer.InvariantCultureIgnoreCase)
        ' Scans every adjacent line pair, one line at a time, so a header is found at any offset.
        ' Only a value starting with "TH." marks a header, and the first occurrence of a block
        ' name wins, ignoring case.
        For i As Integer = 0 To lines.Length - 2
            Dim k As String = lines(i).Trim()
            Dim v As String = lines(i + 1).Trim()
            If Not String.IsNullOrEmpty(k) AndAlso Not String.IsNullOrEmpty(v) AndAlso
               v.StartsWith("TH.", StringComparison.InvariantCultureIgnoreCase) AndAlso
               Not seen.Contains(k) Then
                seen.Add(k)
                cbSavedMappings.Items.Add(New MappingEntry() With {.SrcBlock = k, .DstBlock = v})
            End If
        Next
        summaryArea.Visibility = If(cbSavedMappings.Items.Count > 0, Visibility.Visible, Visibility.Collapsed)
        ' Selecting index 0 happens while the flag is still set, so the editor is not opened by
        ' it.
        If cbSavedMappings.Items.Count > 0 Then cbSavedMappings.SelectedIndex = 0
        _suppressDropDown = False
    End Sub

    Private Sub btnSuaMauSel_Click(sender As Object, e As RoutedEventArgs)
        If Not String.IsNullOrEmpty(_srcBlockName) AndAlso mappingRowsPanel.Children.Count > 0 Then
            Dim editedSrc As String = _srcBlockName
            ' Deleting before rewriting replaces the block's lines, so no duplicate copy is left
            ' behind; the rewritten lines go to the end of the file.
            DeleteMappingFromFile(editedSrc)
            WriteMappingToFile(editedSrc, _dstBlockName)
            mappingArea.Visibility = Visibility.Collapsed
            _srcBlockName = ""
            _dstBlockName = ""
            _srcTags = New List(Of String)
            LoadSummaryFromFile()
            Dim editedEntry = cbSavedMappings.Items.OfType(Of MappingEntry)().
                FirstOrDefault(Function(m) m.SrcBlock.Equals(editedSrc, StringComparison.InvariantCultureIgnoreCase))
            If editedEntry IsNot Nothing Then
                _suppressDropDown = True
                cbSavedMappings.SelectedItem = editedEntry
                _suppressDropDown = False
            End If
        Else
            MsgBox("Vui lòng mở thép mẫu từ danh sách (chọn trong dropdown) trước khi sửa.",
                   MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub btnXoaMauSel_Click(sender As Object, e As RoutedEventArgs)
        Dim selected = TryCast(cbSavedMappings.SelectedItem, MappingEntry)
        If selected IsNot Nothing Then
            DeleteMappingFromFile(selected.SrcBlock)
            mappingArea.Visibility = Visibility.Collapsed
            _srcBlockName = ""
            _dstBlockName = ""
            _srcTags = New List(Of String)
            LoadSummaryFromFile()
        Else
            MsgBox("Vui lòng chọn thép mẫu từ danh sách.", MsgBoxStyle.Information)
        End If
    End Sub

#End Region

#Region " File I/O "

    Private Sub LoadMappingForEdit(srcBlock As String, dstBlock As String)
        Dim mapping = ReadMappingFromFile(srcBlock)
        ' An unsaved or tagless block leaves the current editor as it is.
        If mapping.Count = 0 Then Exit Sub
        _srcBlockName = srcBlock
        _dstBlockName = dstBlock
        ' The combo choices come only from source tags already used in the saved pairs, because
        ' the source block's full tag list is not available here.
        Dim srcTags = mapping.Values.Distinct().ToList()
        _srcTags = srcTags
        lblSrcBlockName.Text = srcBlock
        lblDstBlockName.Text = dstBlock
        mappingRowsPanel.Children.Clear()
        For Each kvp In mapping
            Dim row = BuildMappingRow(srcTags, kvp.Key, kvp.Value)
            mappingRowsPanel.Children.Add(row)
        Next
        mappingArea.Visibility = Visibility.Visible
    End Sub

    Private Sub WriteMappingToFile(srcBlock As String, dstBlock As String)
        Dim lines As New List(Of String)
        lines.Add(srcBlock)
        lines.Add(dstBlock)
        For Each child As UIElement In mappingRowsPanel.Children
            Dim rowGrid = TryCast(child, Grid)
            ' Takes child 0 as the combo and child 1 as the label, matching the order in
            ' BuildMappingRow; rows of any other shape are skipped.
            If rowGrid Is Nothing OrElse rowGrid.Children.Count < 2 Then Continue For
            Dim cb = TryCast(rowGrid.Children(0), ComboBox)
            Dim tb = TryCast(rowGrid.Children(1), TextBlock)
            If cb Is Nothing OrElse tb Is Nothing Then Continue For
            Dim dst As String = If(Not String.IsNullOrEmpty(cb.Text), cb.Text,
                                   If(cb.SelectedItem IsNot Nothing, cb.SelectedItem.ToString(), ""))
            ' Rows with no chosen source tag are not written, so they fall back to the positional
            ' default the next time the block is mapped.
            If String.IsNullOrEmpty(dst) Then Continue For
            lines.Add(srcBlock & "_" & tb.Text)
            lines.Add(dst)
        Next
        ' AppendAllLines adds the pairs after the last existing line, so the file must end with a
        ' newline for the header to start on its own line.
        IO.File.AppendAllLines(cmdReadSTables.assemblypath, lines)
        cmdReadSTables.InitDics()
    End Sub

    Private Sub DeleteMappingFromFile(srcBlock As String)
        If Not IO.File.Exists(cmdReadSTables.assemblypath) Then Exit Sub
        Dim lines = IO.File.ReadAllLines(cmdReadSTables.assemblypath)
        ' Lines equal to the block name (its header) or starting with "block_" are removed
        ' together with the following line, i+2, unless they belong to a longer block name.
        Dim prefix As String = srcBlock & "_"
        ' Guards against prefix overlap. Example: deleting block "A" while block "A_B" is also
        ' saved; "A_B" and "A_B_X" start with "A_" but are kept.
        Dim others = OtherBlockNames(srcBlock, lines)
        Dim newLines As New List(Of String)
        Dim i As Integer = 0
        While i < lines.Length
            Dim key As String = lines(i).Trim()
            If Not String.IsNullOrEmpty(key) AndAlso
               (key.Equals(srcBlock, StringComparison.InvariantCultureIgnoreCase) OrElse
                (key.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase) AndAlso
                 Not IsOtherBlockKey(key, others))) Then
                i += 2
            Else
                newLines.Add(lines(i))
                i += 1
            End If
        End While
        IO.File.WriteAllLines(cmdReadSTables.assemblypath, newLines)
        cmdReadSTables.InitDics()
    End Sub

    Private Function ReadMappingFromFile(srcBlock As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(System.StringComparer.InvariantCultureIgnoreCase)
        If Not IO.File.Exists(cmdReadSTables.assemblypath) Then Return result
        Dim prefix As String = srcBlock & "_"
        Dim lines = IO.File.ReadAllLines(cmdReadSTables.assemblypath)
        Dim others = OtherBlockNames(srcBlock, lines)
        Dim i As Integer = 0
        ' Stops one line before the end so lines(i + 1) always exists; a match consumes its value
        ' line (i += 2), other lines advance by one.
        While i < lines.Length - 1
            Dim key As String = lines(i).Trim()
            Dim val As String = lines(i + 1).Trim()
            If key.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase) AndAlso
               Not IsOtherBlockKey(key, others) Then
                ' The key's "block_" prefix is stripped to leave the destination tag; case is
                ' ignored, and a later pair for the same tag replaces an earlier one.
                result(key.Substring(prefix.Length)) = val
                i += 2
            Else
                i += 1
            End If
        End While
        Return result
    End Function

    ' Names of saved blocks (header line followed by a "TH." line) that start with srcBlock_.
    Private Function OtherBlockNames(srcBlock As String, lines As String()) As List(Of String)
        Dim names As New List(Of String)
        Dim prefix As String = srcBlock & "_"
        ' A name counts as another block only when the next line starts with "TH.", so ordinary
        ' tag keys such as "A_X" are not taken for block names.
        For j As Integer = 0 To lines.Length - 2
            Dim k As String = lines(j).Trim()
            If k.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase) AndAlso
               lines(j + 1).Trim().StartsWith("TH.", StringComparison.InvariantCultureIgnoreCase) Then
                names.Add(k)
            End If
        Next
        Return names
    End Function

    Private Function IsOtherBlockKey(key As String, others As List(Of String)) As Boolean
        For Each n In others
            If key.Equals(n, StringComparison.InvariantCultureIgnoreCase) OrElse
               key.StartsWith(n & "_", StringComparison.InvariantCultureIgnoreCase) Then Return True
        Next
        Return False
    End Function

#End Region

#Region " Default Mapping Management "

    Private Sub btnXoaHet_Click(sender As Object, e As RoutedEventArgs)
        If MsgBox("Xóa hết tất cả thép mẫu trong file btk.txt?",
                  MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Xác nhận") <> MsgBoxResult.Yes Then Exit Sub
        ' Empties the file rather than deleting it, so later reads find an existing, empty file.
        IO.File.WriteAllText(cmdReadSTables.assemblypath, "")
        cmdReadSTables.InitDics()
        mappingArea.Visibility = Visibility.Collapsed
        _srcBlockName = ""
        _dstBlockName = ""
        _srcTags = New List(Of String)
        LoadSummaryFromFile()
    End Sub

    Private Sub btnReset_Click(sender As Object, e As RoutedEventArgs)
        If MsgBox("Reset file btk.txt về nguyên gốc sxCAD?",
                  MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Xác nhận") <> MsgBoxResult.Yes Then Exit Sub
        ' The embedded default content is given a trailing newline so lines appended later by
        ' WriteMappingToFile start on a new line.
        Dim content As String = My.Resources.btk
        If Not content.EndsWith(Environment.NewLine) Then content &= Environment.NewLine
        IO.File.WriteAllText(cmdReadSTables.assemblypath, content)
        cmdReadSTables.InitDics()
        mappingArea.Visibility = Visibility.Collapsed
        _srcBlockName = ""
        _dstBlockName = ""
        _srcTags = New List(Of String)
        LoadSummaryFromFile()
    End Sub

#End Region

#Region " Shop Drawing "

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
        SendCommand("CTT_VALLAVAN")
    End Sub

    Private Sub btnVeShop_Click(sender As Object, e As RoutedEventArgs)
        ' Val reads the leading number and gives 0 for text with none, so "50" gives 50, while
        ' "abc", empty text, zero or negative values show the message.
        Dim ty As Double = Val(txtTyLe.Text)
        If ty <= 0 Then
            MsgBox("Nhập tỷ lệ bản vẽ hợp lệ (ví dụ: 50 cho tỷ lệ 1:50).", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' Stored before the command is queued, so the value is already set when the queued command
        ' runs.
        TyLeShop = ty
        SendCommand("VESHOP_BTK_VALLAVAN")
    End Sub

#End Region
End Class
