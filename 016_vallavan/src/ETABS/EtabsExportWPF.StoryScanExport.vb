' Drives the story table and the element-scanning panel that fill a shared EtabsBuffer before it
' is exported to ETABS. The story list is loaded from TangZManager into DanhSachTang. It is edited
' by add, edit, delete or picking points in the drawing, and each edit is saved back through
' TangZManager.SaveTangZ. btnChonTang_Click takes the highlighted stories, optionally reads origin
' and grid once, then scans one element kind chosen in cmb_CK_Etabs and appends it to Buffer.
' Buffer and DaQuetLuoiTruc are Shared, so scans accumulate across panel instances until
' btnLamMoi_Click resets them, and wall loads need beams already in Buffer.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace ETABS
Partial Public Class EtabsExportWPF
    Inherits UserControl

    ' === Lưới trục nền — lấy từ EtabsCadReader ===
    ' Dùng EtabsCadReader.ChonGocToaDo() + EtabsCadReader.TongHopLuoiTruc().
    ' =========================================================

    ''' <summary>Buffer dữ liệu ETABS dùng chung (shared static)</summary>
    Private Shared Buffer As New EtabsBuffer

    ''' <summary>Đánh dấu đã quét lưới trục (tránh hỏi lại mỗi lần quét thêm)</summary>
    Private Shared DaQuetLuoiTruc As Boolean = False

    ''' <summary>
    ''' Collection bound to Liv_Z; its order is the story order, and RecalculateCaoDo derives STT
    ''' and CaoDo from that order.
    ''' </summary>
    Private DanhSachTang As New ObservableCollection(Of TangItem)

#Region "Load và Cập nhật"

    ''' <summary>
    ''' Rebuilds the story list each time the control loads, so a table saved through TangZManager
    ''' elsewhere shows up here.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ReloadData()
    End Sub

    ''' <summary>
    ''' Clears and refills DanhSachTang in place instead of replacing it, so Liv_Z stays bound to
    ''' the same collection; a Nothing result from LoadTangZ leaves the list empty.
    ''' </summary>
    Public Sub ReloadData()
        Try
            DanhSachTang.Clear()
            Dim list = TangZManager.LoadTangZ()
            If list IsNot Nothing Then
                For Each item In list
                    DanhSachTang.Add(item)
                Next
            End If
            Liv_Z.ItemsSource = DanhSachTang

            ' Cập nhật trạng thái Buffer
            UpdateStatus()
        Catch ex As Exception
            ' Errors are only printed through EDs.Princ with no dialog, and UpdateStatus is then
            ' skipped.
            EDs.Princ("ETABS ReloadData: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sums item counts over all batches of each kind and lists only nonzero kinds; e.g. column
    ''' batches of 12 and 8 items plus 5 floors give "Buffer: 20 cột + 5 sàn". An empty buffer shows
    ''' grey text, otherwise cyan.
    ''' </summary>
    Private Sub UpdateStatus()
        Dim parts As New List(Of String)
        Dim totalCots = Buffer.ColumnBatches.Sum(Function(b) b.Items.Count)
        Dim totalVachs = Buffer.WallBatches.Sum(Function(b) b.Items.Count)
        Dim totalDams = Buffer.BeamBatches.Sum(Function(b) b.Items.Count)
        If totalCots > 0 Then parts.Add($"{totalCots} cột")
        If totalVachs > 0 Then parts.Add($"{totalVachs} vách")
        If totalDams > 0 Then parts.Add($"{totalDams} dầm")
        If Buffer.Floors.Count > 0 Then parts.Add($"{Buffer.Floors.Count} sàn")
        If Buffer.WallLoads.Count > 0 Then parts.Add($"{Buffer.WallLoads.Count} tải tường")

        If parts.Count = 0 Then
            txtStatus.Text = "Buffer: trống"
            txtStatus.Foreground = New SolidColorBrush(Color.FromRgb(&H88, &H88, &H88))
        Else
            txtStatus.Text = "Buffer: " & String.Join(" + ", parts)
            txtStatus.Foreground = New SolidColorBrush(Color.FromRgb(&H0, &HD4, &HFF))
        End If
    End Sub

    ''' <summary>
    ''' The first row is always a base level at CaoDo 0 with HTang 0, and txtHTang is ignored for
    ''' it. Later rows stack on the last row: last CaoDo 3300 plus input 3000 gives CaoDo 6300, with
    ''' STT equal to the new count.
    ''' </summary>
    Private Sub btnThemZ_Click(sender As Object, e As RoutedEventArgs)
        Try
            If DanhSachTang.Count = 0 Then
                DanhSachTang.Add(New TangItem With {
                    .STT = 1,
                    .HTang = 0,
                    .CaoDo = 0
                })
            Else
                Dim hTang As Double = 0
                ' Non-numeric text and zero or negative heights are rejected before anything
                ' changes.
                If Not Double.TryParse(txtHTang.Text, hTang) OrElse hTang <= 0 Then
                    MessageBox.Show("Vui lòng nhập chiều cao tầng hợp lệ!", "vallaVan")
                    Return
                End If
                Dim newCaoDo = CDbl(DanhSachTang.Last().CaoDo) + hTang
                DanhSachTang.Add(New TangItem With {
                    .STT = DanhSachTang.Count + 1,
                    .HTang = hTang,
                    .CaoDo = newCaoDo
                })
            End If
            ' The whole list is saved after every edit; Items.Refresh redraws rows whose values
            ' were changed in place.
            TangZManager.SaveTangZ(DanhSachTang.ToList())
            Liv_Z.Items.Refresh()
        Catch ex As Exception
            EDs.Princ("btnThemZ error: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the selected row's HTang changes; every CaoDo is then rebuilt from the heights in list
    ''' order.
    ''' </summary>
    Private Sub btnSuaZ_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim selItem = TryCast(Liv_Z.SelectedItem, TangItem)
            If selItem Is Nothing Then
                MessageBox.Show("Chọn 1 tầng để sửa!", "vallaVan")
                Return
            End If
            Dim newHTang As Double = 0
            If Not Double.TryParse(txtHTang.Text, newHTang) OrElse newHTang <= 0 Then
                MessageBox.Show("Nhập chiều cao tầng hợp lệ!", "vallaVan")
                Return
            End If
            selItem.HTang = newHTang
            RecalculateCaoDo()
            TangZManager.SaveTangZ(DanhSachTang.ToList())
            Liv_Z.Items.Refresh()
        Catch ex As Exception
            EDs.Princ("btnSuaZ error: " & ex.Message, "")
        End Try
    End Sub

    Private Sub btnXoaZ_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim selItem = TryCast(Liv_Z.SelectedItem, TangItem)
            ' A click with nothing selected is ignored silently; after removal the remaining rows
            ' are renumbered and restacked.
            If selItem Is Nothing Then Return
            DanhSachTang.Remove(selItem)
            RecalculateCaoDo()
            TangZManager.SaveTangZ(DanhSachTang.ToList())
            Liv_Z.Items.Refresh()
        Catch ex As Exception
            EDs.Princ("btnXoaZ error: " & ex.Message, "")
        End Try
    End Sub

    Private Sub btn_del_all_z_Click(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show("Xóa toàn bộ tầng?", "vallaVan", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
            DanhSachTang.Clear()
            ' Saving the emptied list wipes the stored story table, not only the view.
            TangZManager.SaveTangZ(DanhSachTang.ToList())
            Liv_Z.Items.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Builds the story table from picked points using only their Y values: CaoDo is the point's Y
    ''' and HTang is the absolute Y difference from the previous point, the first row using its own
    ''' Y. Picks at Y 0, 3600, 6900 give heights 0, 3600, 3300. Fewer than two points keep the
    ''' existing table.
    ''' </summary>
    Private Sub btn_Get_data_z_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim ed As Editor = Curs.Editor
            Dim pnts As ArrayList = molDraw_ORG.Get_Point_Array("Chọn các điểm cao độ tầng (từ thấp lên cao):")
            If pnts IsNot Nothing AndAlso pnts.Count > 1 Then
                DanhSachTang.Clear()
                For i = 0 To pnts.Count - 1
                    Dim pnt As Point3d = pnts(i)
                    Dim hTang = If(i = 0, pnt.Y, pnt.Y - CType(pnts(i - 1), Point3d).Y)
                    DanhSachTang.Add(New TangItem With {
                        .STT = i + 1,
                        .HTang = Math.Abs(hTang),
                        .CaoDo = pnt.Y
                    })
                Next
                TangZManager.SaveTangZ(DanhSachTang.ToList())
                Liv_Z.ItemsSource = DanhSachTang
            End If
        Catch ex As Exception
            EDs.Princ("btn_Get_data_z error: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Running sum of HTang in list order, overwriting stored values: heights 0, 3600, 3300 give
    ''' CaoDo 0, 3600, 6900 and STT 1, 2, 3.
    ''' </summary>
    Private Sub RecalculateCaoDo()
        Dim currentZ As Double = 0
        For i = 0 To DanhSachTang.Count - 1
            currentZ += CDbl(DanhSachTang(i).HTang)
            DanhSachTang(i).STT = i + 1
            DanhSachTang(i).CaoDo = currentZ
        Next
    End Sub

#End Region

#Region "Chọn Tầng và Quét Tất Cả"

    ''' <summary>
    ''' Chọn tầng → Hỏi quét lưới trục (nếu chưa) → Chọn gốc → Chọn cấu kiện 1 tầng → Dump buffer.
    ''' </summary>
    Private Sub btnChonTang_Click(sender As Object, e As RoutedEventArgs)
        ' The story selection is stored in Buffer.Stories before scanning, replacing any earlier
        ' selection, and each case picks its own origin through ChonGocToaDo and keeps it beside
        ' its items.
        Try
            ' === B1: Lấy TangItem được bôi đen ===
            Dim selectedTangItems = LayDanhSachTang()
            If selectedTangItems.Count = 0 Then
                MessageBox.Show("Bôi đen ít nhất 1 tầng trên danh sách!", "vallaVan")
                Return
            End If

            ' === B2: Hỏi quét lưới trục (1 lần duy nhất) ===
            If Not DaQuetLuoiTruc Then
                ' DaQuetLuoiTruc becomes True only on Yes, so answering No asks again at the next
                ' scan.
                Dim hoi = MessageBox.Show("Quét lưới trục trước?",
                                          "vallaVan", MessageBoxButton.YesNo)
                If hoi = MessageBoxResult.Yes Then
                    ' === GỌI TRỰC TIẾP từ EtabsCadReader ===
                    Buffer.Origin = EtabsCadReader.ChonGocToaDo()
                    Buffer.Grids = EtabsCadReader.TongHopLuoiTruc()
                    DaQuetLuoiTruc = True
                End If
            End If

            ' === B3: Hỏi nếu Buffer đã có dữ liệu ===
            If Buffer.TotalElements > 0 Then
                ' Yes keeps existing data and appends, No empties Buffer before scanning, Cancel
                ' leaves everything unchanged.
                Dim hoi = MessageBox.Show(
                    $"Buffer hiện có {Buffer.TotalElements} phần tử." & vbCrLf &
                    "YES = Gộp thêm" & vbCrLf &
                    "NO = Xóa cũ, làm mới",
                    "vallaVan — ETABS",
                    MessageBoxButton.YesNoCancel)

                If hoi = MessageBoxResult.Cancel Then Return
                If hoi = MessageBoxResult.No Then
                    Buffer.Clear()
                End If
            End If

            ' === B4: Capture index ComboBox (loại cấu kiện cần quét) ===
            Dim selectedCK As Integer = cmb_CK_Etabs.SelectedIndex

            ' === B5: Gán danh sách tầng ===
            Buffer.Stories = selectedTangItems

            ' === B6: Quét 1 tầng đã tham chiếu — dump ra buffer theo CK đã chọn ===
            Select Case selectedCK
                ' Column and wall batches keep the picked origin with their items; their
                ' coordinates are not shifted here.
                Case 0 ' COT — dùng EtabsCadReader
                    Dim goc = EtabsCadReader.ChonGocToaDo()
                    Dim dsCot = EtabsCadReader.TongHopDSCot()
                    Buffer.ColumnBatches.Add(New EtabsBatch(Of ColumnInfor) With {
                        .Origin = goc, .Items = dsCot})
                    EDs.Princ($"Đã quét {dsCot.Count} cột × {selectedTangItems.Count} tầng", "")

                Case 1 ' VACH — dùng EtabsCadReader
                    Dim goc = EtabsCadReader.ChonGocToaDo()
                    Dim dsVach = EtabsCadReader.TongHopDSVach()
                    Buffer.WallBatches.Add(New EtabsBatch(Of WallInfor) With {
                        .Origin = goc, .Items = dsVach})
                    EDs.Princ($"Đã quét {dsVach.Count} vách × {selectedTangItems.Count} tầng", "")

                Case 2 ' DAM & SAN — dùng EtabsCadReader
                    Dim goc = EtabsCadReader.ChonGocToaDo()
                    ' The chosen origin is passed to the interactive reader, which returns beams
                    ' and floor panels together; a Nothing result adds neither.
                    Dim result = EtabsCadReader.TongHopDSDamVaSanInteractive(goc)
                    If result IsNot Nothing Then
                        Dim dsDam = result.Beams
                        Dim dsSan = result.Floors
                        EDs.Princ($"Đã quét {dsDam.Count} dầm, tự động nhận diện {dsSan.Count} ô sàn.", "")

                        ' Thêm Dầm vào danh sách Batch
                        If dsDam.Count > 0 Then
                            Dim damBatch As New EtabsBatch(Of Mat_Bang_Dam.BeamInfor) With {
                                .Origin = goc, .Items = dsDam}
                            Buffer.BeamBatches.Add(damBatch)
                        End If

                        ' Thêm các Ô Sàn đã nhận diện vào Buffer mapping theo từng tầng hiện tại
                        If dsSan.Count > 0 Then
                            ' Each detected floor panel is added once per highlighted story with
                            ' Name set to that story's STT, so 4 panels and 3 stories add 12
                            ' entries.
                            For Each tang In selectedTangItems
                                For Each boSan In dsSan
                                    Dim tmpSan = New Mat_Bang_Dam.FloorSumary() With {
                                        .Name = tang.STT,
                                        .Thickness = boSan.Thickness,
                                        .Boundaries = boSan.Boundaries
                                    }
                                    Buffer.Floors.Add(tmpSan)
                                Next
                            Next
                        End If
                        EDs.Princ($"=> Gán cho {selectedTangItems.Count} tầng thành công.", "")
                    End If

                Case 3
                    ' === QUÉT TƯỜNG — tính tải tường lên dầm ===
                    Dim goc = EtabsCadReader.ChonGocToaDo()
                    ' Starts as Nothing and is tested for Nothing after TongHopDSTuong runs.
                    Dim dsItemForDoors As List(Of Mat_Bang_Dam.ItemSegment) = Nothing
                    Dim dsTuong = EtabsCadReader.TongHopDSTuong(dsItemForDoors)

                    ' STEP 2: Dịch chuyển các Đối tượng (Tường, Cửa) thẳng về Gốc Tọa độ chung
                    Dim mtxMove = Matrix3d.Displacement(New Vector3d(-goc.X, -goc.Y, 0))
                    For Each w In dsTuong
                        w.P01 = w.P01.TransformBy(mtxMove)
                        w.P02 = w.P02.TransformBy(mtxMove)
                        w.P1 = w.P1.TransformBy(mtxMove)
                        w.P2 = w.P2.TransformBy(mtxMove)
                    Next
                    If dsItemForDoors IsNot Nothing Then
                        For Each it In dsItemForDoors
                            it.P01 = it.P01.TransformBy(mtxMove)
                            it.P02 = it.P02.TransformBy(mtxMove)
                        Next
                    End If

                    ' STEP 3: Lấy danh sách Dầm từ Buffer làm mốc gán tải
                    Dim dsDam = Buffer.BeamBatches.SelectMany(Function(b) b.Items).ToList()

                    If dsTuong.Count > 0 AndAlso dsDam.Count > 0 Then
                        ' Tính toán H_Tuong và H_Dam để truyền cho công thức tải
                        Dim hTuong As Double = 0
                        ' Wall height is the first highlighted story's HTang; zero, negative or
                        ' unparsable values fall back to 3300.
                        Double.TryParse(selectedTangItems(0).HTang.ToString(), hTuong)
                        If hTuong <= 0 Then hTuong = 3300

                        ' Beam depth is averaged over all beams, scaling values below 1 by 1000:
                        ' depths 0.5 and 600 average to 550.
                        Dim hDam As Double = If(dsDam.Count > 0, dsDam.Average(Function(b) If(b.H < 1, b.H * 1000, b.H)), 400)

                        ' Gộp nạp Cấu Hình và Đưa vào Tính
                        Dim finalConfig As LoadCombinationConfig = EtabsBuffer.GetLoadConfig()
                        ' Brick unit weight and plaster load come from the load configuration
                        ' given by EtabsBuffer.GetLoadConfig.
                        Dim results = WallLoadCalculator.Calculate(dsTuong, dsItemForDoors, dsDam, hTuong, hDam, finalConfig.Gamma_Brick, finalConfig.Q_Trat)

                        ' When no loads result, counts and the first wall and beam endpoints are
                        ' printed so the two coordinate sets can be compared.
                        If results.Count = 0 Then
                            EDs.Princ($"DEBUG CASE3: tuongs={dsTuong.Count}, beams={dsDam.Count}", "")
                            If dsTuong.Count > 0 Then
                                Dim dw = dsTuong(0)
                                EDs.Princ($"DEBUG 1st Wall: P1={dw.P01}, P2={dw.P02}, B={dw.B}, Len={dw.P01.DistanceTo(dw.P02)}", "")
                            End If
                            If dsDam.Count > 0 Then
                                Dim db = dsDam(0)
                                EDs.Princ($"DEBUG 1st Beam: P1={db.P01}, P2={db.P02}", "")
                            End If
                        End If

                        ' Results are appended even when the list is empty.
                        Buffer.WallLoads.AddRange(results)
                        EDs.Princ($"Đã tính {results.Count} tải tường → gán lên dầm", "")
                    ElseIf dsDam.Count = 0 Then
                        MessageBox.Show("Cần quét dầm trước khi quét tường!" & vbCrLf &
                                        "(Để biết gán tải lên dầm nào)", "vallaVan")
                    End If
            End Select

            ' The status line refreshes only when the scan finished without an exception.
            UpdateStatus()

        Catch ex As Exception
            EDs.Princ("btnChonTang error: " & ex.Message, "")
            MessageBox.Show("Lỗi khi quét: " & ex.Message, "vallaVan")
        End Try
    End Sub

    ''' <summary>
    ''' Collects the highlighted rows of Liv_Z, skipping anything that is not a TangItem; the result
    ''' is empty rather than Nothing when nothing is selected.
    ''' </summary>
    Private Function LayDanhSachTang() As List(Of TangItem)
        Dim result As New List(Of TangItem)
        For Each item In Liv_Z.SelectedItems
            Dim tang = TryCast(item, TangItem)
            If tang IsNot Nothing Then
                result.Add(tang)
            End If
        Next
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Buffer dữ liệu ETABS dùng chung cho các thao tác khác (VD: XuatExcelBang).
    ''' </summary>
    Public ReadOnly Property SharedBuffer As EtabsBuffer
        Get
            ' Returns the Shared instance every panel writes to, so callers see scans made in any
            ' instance.
            Return Buffer
        End Get
    End Property

#Region "Gửi sang & Launch ETABS"

    Private Sub btnExportEtabs_Click(sender As Object, e As RoutedEventArgs)
        ' ═══ KIỂM TRA BẢN QUYỀN ═══════════════════════════════════════
        Dim mcheck As New Active_main()
        ' The licence check runs first; on failure its dialog is shown modally through AutoCAD and
        ' nothing is exported.
        If Not mcheck.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(mcheck)
            Return
        End If
        ' ═════════════════════════════════════════════════════════════════
        Try
            ' Buffer counts as empty only with neither elements nor grids, so grids alone can be
            ' exported.
            If Buffer.TotalElements = 0 AndAlso Buffer.Grids.Count = 0 Then
                MessageBox.Show("Buffer trống! Quét cấu kiện trước.", "vallaVan")
                Return
            End If

            If Buffer.Stories.Count = 0 Then
                ' Falls back to the whole story table when no scan has set Buffer.Stories.
                Buffer.Stories = DanhSachTang.ToList()
            End If

            If Buffer.Stories.Count = 0 Then
                MessageBox.Show("Chưa có danh sách tầng!", "vallaVan")
                Return
            End If

            Dim cbi = TryCast(cmb_CapBT.SelectedItem, ComboBoxItem)
            ' Concrete grade is the text of the selected combo item, defaulting to B25 when none
            ' is selected.
            Buffer.CapBeTong = If(cbi IsNot Nothing, cbi.Content.ToString(), "B25")

            ' ExportAll receives the whole buffer and its returned message is shown as is.
            Dim msg As String = EtabsExportService.ExportAll(Buffer)
            MessageBox.Show(msg, "vallaVan — Kết quả xuất ETABS")

        Catch ex As Exception
            EDs.Princ("btnExportEtabs error: " & ex.Message, "")
            MessageBox.Show("Lỗi khi xuất ETABS: " & ex.Message, "vallaVan")
        End Try
    End Sub

    Private Sub btnLamMoi_Click(sender As Object, e As RoutedEventArgs)
        ' Resets both Shared fields, so the next scan asks about the grid again.
        Buffer.Clear()
        DaQuetLuoiTruc = False
        UpdateStatus()
        EDs.Princ("Buffer đã reset.", "")
    End Sub

    Private Sub btnLaunchEtabs_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim _api As ETABSv1.cOAPI = EtabsConnectionService.GetConnection(False)
            ' Success is reported only when a connection object comes back; a Nothing result shows
            ' no message.
            If _api IsNot Nothing Then
                MessageBox.Show("Khởi động / Kết nối ETABS thành công!", "vallaVan", MessageBoxButton.OK)
            End If
        Catch ex As Exception
            EDs.Princ("btnLaunchEtabs error: " & ex.Message, "")
            MessageBox.Show("Lỗi khi mở ETABS: " & ex.Message, "vallaVan")
        End Try
    End Sub

#End Region

End Class
End Namespace
