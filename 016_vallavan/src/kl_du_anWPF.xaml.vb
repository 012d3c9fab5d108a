' Builds a three-tab WPF window that an AutoCAD command opens modelessly, and uses it to gather
' quantity and cost rows for a building project and price them. Each scan button hides the window,
' runs a component scanner that fills dtg_Tong_KL, and then GopKetQua merges that grid's rows
' under a group heading into the shared dtTongHop table, which HienThiTongHop totals.
' TinhTongHopVLNCM splits dtTongHop into material, labour and machine lines on the second tab. The
' third tab edits unit prices in dtBangGia and pushes them back into dtTongHop and into that
' split. The overhead, profit and VAT percentages act as one compounded factor, and _prevFactor
' records it so unit prices can be rescaled when the boxes change. dtTongHop is saved to and read
' from XML files together with its schema.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports Brushes = System.Windows.Media.Brushes
Imports Clipboard = System.Windows.Clipboard
Imports Color = System.Windows.Media.Color
Imports MessageBox = System.Windows.MessageBox
Imports OpenFileDialog = Microsoft.Win32.OpenFileDialog
Imports SaveFileDialog = Microsoft.Win32.SaveFileDialog

''' <summary>
''' Window behind the project quantity command. Its fields keep scan results and the three tab
''' tables alive between button clicks, so a later scan or price update works on whatever earlier
''' ones left.
''' </summary>
Public Class KL_du_anWPF
    ''' <summary>
    ''' Scanner instances held as fields. The column, slab, wall, lintel, tank and stair buttons
    ''' reuse these, while the single-footing button replaces _klMongDon with a new instance on
    ''' every scan.
    ''' </summary>
    Private _klMongDon As New TKL_Mong_Don
    Private _klDamSan As New TKL_Dam_San
    Private _klCot As New TKL_Cot
    Private _klTuong As New TKL_Tuong
    Private _klLanhTo As New TKL_LanhTo
    Private _klBe As New TKL_Be_Tu_Hoai
    Private _klThang As New TKL_Thang_Bo
    ''' <summary>
    ''' Material, labour and machine breakdown shown on the second tab. Each TinhTongHopVLNCM call
    ''' rebuilds it from scratch, and the combined Excel export reads it.
    ''' </summary>
    Private dtVLNCM As System.Data.DataTable
    ''' <summary>File đang mở hiện tại (nếu có)</summary>
    Private _currentFilePath As String = Nothing
    ''' <summary>
    ''' Strip footings found by the last strip-footing scan. Each scan replaces the list and hands
    ''' it to TKL_Mong_Bang together with the two solid lists below.
    ''' </summary>
    Private MBS As New List(Of MongBang)
    Private GMS As New List(Of GiangMong)
    ''' <summary>
    ''' These two solid lists go into both the strip-footing and tie-beam collectors and then into
    ''' their estimators, so both scans share the same two lists on this window.
    ''' </summary>
    Private intersections_top As New List(Of Solid3d)
    Private intersections_bot As New List(Of Solid3d)
    ''' <summary>
    ''' Steel table read for strip footings. It is reassigned only when the user answers Yes, so
    ''' answering No keeps the table from an earlier scan.
    ''' </summary>
    Private ThepSan As New CauKienInfor
    ''' <summary>
    ''' Steel tables read for tie beams. As with ThepSan, they are kept from an earlier scan unless
    ''' the user answers Yes.
    ''' </summary>
    Private ThepGiang As New List(Of CauKienInfor)
    ''' <summary>
    ''' Combined quantity table behind the first tab. Every column is a string, and group heading
    ''' rows carry only NoiDung. It is the source for totals, the breakdown, price updates, saving
    ''' and export.
    ''' </summary>
    Private dtTongHop As System.Data.DataTable

    ''' <summary>File lưu kích thước cửa sổ</summary>
    Private Shared ReadOnly SettingsFile As String = Path.Combine(Path.GetTempPath(), "Data\vallaVan_KL_du_an_size.sxc")

    ''' <summary>Các tiêu đề nhóm (phải khớp EXACT với tên trong code quét)</summary>
    Private Shared ReadOnly TieuDeNhom As String() = {
        "MÓNG ĐƠN",
        "MÓNG BĂNG",
        "MÓNG CỌC",
        "GIẰNG MÓNG",
        "CỘT",
        "DẦM SÀN",
        "TƯỜNG",
        "BỂ",
        "BỂ TỰ HOẠI",
        "LANH TÔ",
        "THANG",
        "THANG BỘ",
        "TRẦN",
        "LÁT SÀN"
    }

#Region "==================================== TAB 1 — TỔNG HỢP ===================================="

    ''' <summary>
    ''' Runs once the window has loaded. The saved size is applied first, then the three percentage
    ''' boxes are filled from the stored settings.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        RestoreWindowSize()
        LoadGTLNVATFromSettings()
    End Sub

    ''' <summary>Nạp GT/LN/VAT từ Settings đã lưu lần trước</summary>
    Private Sub LoadGTLNVATFromSettings()
        ' GetSetting returns the given default when a key is missing, so each box always gets a
        ' value. If reading the settings throws, the Catch keeps the XAML text.
        Try
            Dim dnMuc As String = GetType(DuToan.DinhMuc).GetType.Namespace
            Dim gt As String = GetSetting(dnMuc, "Setting", "cpGT", "10.9")
            Dim ln As String = GetSetting(dnMuc, "Setting", "cpLN", "12.0")
            Dim vat As String = GetSetting(dnMuc, "Setting", "cpVAT", "8.0")
            tbGT.Text = gt
            tbLN.Text = ln
            tbVAT.Text = vat
        Catch
            ' Giữ giá trị mặc định trong XAML nếu Settings không có
        End Try
    End Sub

    ''' <summary>Khôi phục kích thước cửa sổ thủ công</summary>
    Private Sub RestoreWindowSize()
        ' The size file holds the width on the first line and the height on the second. Any read
        ' or parse failure is swallowed, so the window opens at its XAML size.
        Try
            If IO.File.Exists(SettingsFile) Then
                Dim lines() As String = IO.File.ReadAllLines(SettingsFile)
                If lines.Length >= 2 Then
                    Dim w As Double, h As Double
                    If Double.TryParse(lines(0), w) AndAlso Double.TryParse(lines(1), h) Then
                        ' Values of 100 or less are ignored, so a damaged or collapsed entry
                        ' cannot open an unusably small window.
                        If w > 100 AndAlso h > 100 Then
                            Me.Width = w
                            Me.Height = h
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>Lưu kích thước cửa sổ khi đóng</summary>
    Private Sub SaveWindowSize()
        ' The Data subfolder under the temp path may not exist yet, so it is created before
        ' writing. Failures are swallowed, so closing never fails because of this step.
        Try
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(SettingsFile))
            ' ActualWidth and ActualHeight give the rendered size. They are written with the
            ' current culture, which is also the culture Double.TryParse uses when the file is
            ' read back.
            IO.File.WriteAllLines(SettingsFile, {
                Me.ActualWidth.ToString(),
                Me.ActualHeight.ToString()
            })
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The size is saved before the base class raises Closing, so it is written even if a handler
    ''' later cancels the close.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        SaveWindowSize()
        MyBase.OnClosing(e)
    End Sub

    ''' <summary>Command để mở form này</summary>
    <CommandMethod("TKL_VALLAVAN")>
    Public Sub TKL_VALLAVAN()
        ' The Static local keeps the window reference across command calls. A new window is made
        ' only when none exists or the previous one is no longer loaded; otherwise the open one is
        ' focused.
        Static acWinKLDA As KL_du_anWPF = Nothing

        If acWinKLDA Is Nothing OrElse Not acWinKLDA.IsLoaded Then
            acWinKLDA = New KL_du_anWPF()
            ' ShowModelessWindow lets the user keep working in the drawing while the window stays
            ' open.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowModelessWindow(acWinKLDA)
        Else
            acWinKLDA.Focus()
        End If
    End Sub

    ''' <summary>Mở file khối lượng dự án đã lưu</summary>
    Private Sub ts_Open_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim ofd As New OpenFileDialog With {
                .Filter = "File khối lượng (*.esp;*.sxkl)|*.esp;*.sxkl|Tất cả (*.*)|*.*",
                .Title = "Mở file khối lượng"
            }
            ' ShowDialog returns Nullable(Of Boolean). Anything other than True, such as cancel or
            ' close, ends the handler without touching the current data.
            If ofd.ShowDialog() <> True Then Return

            Dim ds As New DataSet()
            ' Files written by the save buttons carry their schema, so reading them through a
            ' DataSet restores the table with its columns. Only the first table is used.
            ds.ReadXml(ofd.FileName)

            If ds.Tables.Count = 0 Then
                MessageBox.Show("File không chứa dữ liệu khối lượng.", "Thông báo")
                Return
            End If

            ' The loaded table replaces dtTongHop outright, including any rows scanned earlier.
            ' Later plain saves go to the same path.
            dtTongHop = ds.Tables(0)
            _currentFilePath = ofd.FileName

            ' Hiển thị trên Tab 1
            dtg_Tong_KL.ItemsSource = dtTongHop.DefaultView
            ' The grid is bound before HienThiTongHop runs because that method returns early on an
            ' empty table. Binding here means an empty file still clears the old rows from the
            ' screen.
            HienThiTongHop()

            ' Cập nhật title
            Me.Title = "Khối lượng dự án — " & Path.GetFileName(ofd.FileName)

        Catch ex As System.Exception
            MessageBox.Show("Lỗi mở file: " & ex.Message, "Lỗi")
        End Try
    End Sub

    ''' <summary>Lưu khối lượng hiện tại</summary>
    Private Sub ts_Save_Click(sender As Object, e As RoutedEventArgs)
        ' With no current path, Save falls through to Save As, which asks for a file name and then
        ' remembers it.
        If String.IsNullOrEmpty(_currentFilePath) Then
            TS_SaveAs_Click(sender, e)
            Return
        End If
        Try
            ' EnsureDataTable lets Save run before any scan; in that case an empty table with all
            ' twelve columns is written.
            EnsureDataTable()
            ' WriteXml needs a table name, and a fixed name keeps files written here and by Save
            ' As in the same form.
            dtTongHop.TableName = "KhoiLuong"
            dtTongHop.WriteXml(_currentFilePath, System.Data.XmlWriteMode.WriteSchema)
            MessageBox.Show("Đã lưu: " & _currentFilePath, "Thông báo")
        Catch ex As System.Exception
            MessageBox.Show("Lỗi lưu file: " & ex.Message, "Lỗi")
        End Try
    End Sub

    ''' <summary>Lưu khối lượng sang file khác</summary>
    Private Sub TS_SaveAs_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim sfd As New SaveFileDialog With {
                .Filter = "Khối lượng vallaVan (*.sxkl)|*.sxkl|Tất cả (*.*)|*.*",
                .Title = "Lưu file khối lượng"
            }
            ' The dialog proposes the current file's name when a file is open, and a default name
            ' otherwise.
            If Not String.IsNullOrEmpty(_currentFilePath) Then
                sfd.FileName = Path.GetFileName(_currentFilePath)
            Else
                sfd.FileName = "KhoiLuong_DuAn.sxkl"
            End If

            If sfd.ShowDialog() <> True Then Return
            EnsureDataTable()
            dtTongHop.TableName = "KhoiLuong"
            dtTongHop.WriteXml(sfd.FileName, System.Data.XmlWriteMode.WriteSchema)
            ' The chosen path becomes the current one, so later plain saves overwrite it.
            _currentFilePath = sfd.FileName

            ' Cập nhật title
            Me.Title = "Khối lượng dự án — " & Path.GetFileName(sfd.FileName)
            MessageBox.Show("Đã lưu: " & sfd.FileName, "Thông báo")
        Catch ex As System.Exception
            MessageBox.Show("Lỗi lưu file: " & ex.Message, "Lỗi")
        End Try
    End Sub

#Region "===== KẾT NỐI FACEBOOK, YOUTUBE, WEBSITE"
    ''' <summary>
    ''' Each link button passes a fixed address to Module_vallavan.OpenBrowser.
    ''' </summary>
    Private Sub tsb_zalo_Click(sender As Object, e As RoutedEventArgs)
        Module_vallavan.OpenBrowser(Module_vallavan.link_ZL)
    End Sub


    Private Sub tsb_facebook_Click(sender As Object, e As RoutedEventArgs)
        Module_vallavan.OpenBrowser(Module_vallavan.link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As RoutedEventArgs)
        Module_vallavan.OpenBrowser(Module_vallavan.link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As RoutedEventArgs)
        Module_vallavan.OpenBrowser(Module_vallavan.link_WB)
    End Sub

    Private Sub tsb_link_video_Click(sender As Object, e As RoutedEventArgs)
        Module_vallavan.OpenBrowser("https://video.example/kl-du-an")
    End Sub


#End Region

    ''' <summary>Khởi tạo bảng dữ liệu tổng hợp với đủ cột</summary>
    Private Sub EnsureDataTable()
        ' The table is created only once. All columns are strings in a fixed order, and GopKetQua
        ' copies scanner rows into it by column position, so this order must match the scanner
        ' grids.
        If dtTongHop Is Nothing Then
            Dim columns As String() = {"STT", "MaHieu", "NoiDung", "DonVi", "Cong", "DonGia", "ThanhTien",
                                       "TenCK", "SoLuong", "Dai", "Rong", "Cao"}
            dtTongHop = New System.Data.DataTable
            For Each col As String In columns
                dtTongHop.Columns.Add(col, GetType(String))
            Next
        End If
    End Sub

    ''' <summary>Hiển thị dtTongHop lên dtg_Tong_KL và tính tổng giá trị</summary>
    Private Sub HienThiTongHop()
        ' For a missing or empty table nothing is rebound or totalled, so the previous total text
        ' stays as it was.
        If dtTongHop Is Nothing OrElse dtTongHop.Rows.Count = 0 Then
            Exit Sub
        End If

        dtg_Tong_KL.ItemsSource = dtTongHop.DefaultView

        Dim tongGia As Double = 0
        For i As Integer = 0 To dtTongHop.Rows.Count - 1
            Dim row As System.Data.DataRow = dtTongHop.Rows(i)
            ' Heading rows have an empty ThanhTien and are skipped. The commas used as group
            ' separators are removed before parsing, so "1,250,000" adds 1250000 to the total.
            If row("ThanhTien") IsNot Nothing AndAlso row("ThanhTien").ToString <> "" Then
                Dim v As Double
                If Double.TryParse(row("ThanhTien").ToString.Replace(",", ""), v) Then tongGia += v
            End If
        Next
        If txt_tong_gia_tri_cong_trinh IsNot Nothing Then
            ' The "#,###" format writes the total with group separators; a total of zero produces
            ' no digits.
            txt_tong_gia_tri_cong_trinh.Text = "Tổng giá trị công trình là: " & tongGia.ToString("#,###") & " VNĐ"
        End If
    End Sub

    ''' <summary>
    ''' Nạp dữ liệu từ module 3D vào form.
    ''' </summary>
    Friend Sub LoadData3D(dt As System.Data.DataTable)
        ' The caller's table becomes the combined table as-is rather than being merged, and then
        ' the grid and total are refreshed.
        dtTongHop = dt
        HienThiTongHop()
    End Sub

#Region "===== QUÉT MÓNG ĐƠN ====="
    ''' <summary>
    ''' Every scan handler follows the same order: lock the active document, hide the window so the
    ''' drawing can be picked, make sure dtTongHop exists, run the scanner into dtg_Tong_KL, merge
    ''' under the group heading, redisplay, and show the window again.
    ''' </summary>
    Private Sub btn_mong_don_Click(sender As Object, e As RoutedEventArgs)
        ' The document lock is held through the whole scan and merge, and Using releases it even
        ' when the handler returns early.
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' Khởi tạo & quét
                Dim klMongDon As New TKL_Mong_Don
                ' A new scanner replaces the stored one on each single-footing scan, whereas most
                ' other component buttons reuse their field.
                _klMongDon = klMongDon
                ' The scanner writes its rows into dtg_Tong_KL. The heading then passed to
                ' GopKetQua must be one of the TieuDeNhom entries, or a rescan could not find and
                ' replace this group.
                klMongDon.TKL_Mong_Don_VALLAVAN(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "MÓNG ĐƠN")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The window is shown again before the message appears, so the user is not left
                ' without it after a failed scan.
                Me.Show()
                MessageBox.Show("Lỗi quét Móng đơn: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT MÓNG BĂNG ====="
    ''' <summary>
    ''' Quét móng băng: ẩn form → thu thập MBS → hỏi user thép → gọi TKL_Mong_Bang.
    ''' </summary>
    Private Sub btn_mong_bang_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' ===== Bước 1: Thu thập dữ liệu móng băng chuyên môn =====
                Dim countCount As Integer = 0
                ' Gathers the strip footings and fills the two intersection lists. countCount
                ' starts at zero and is passed on to DuToanMongBang_New below.
                MBS = TongHopMongs.TongHopMong(intersections_top,
                                               intersections_bot,
                                               countCount, False)
                ' If nothing is found, the window is shown again and the scan stops before asking
                ' about steel, leaving dtTongHop unchanged.
                If Not MBS.Any Then
                    MessageBox.Show("Không tìm thấy móng băng nào trong bản vẽ.", "Thông báo")
                    Me.Show()
                    Exit Sub
                End If

                ' ===== Bước 2: Hỏi user có muốn lấy thép không =====
                Dim iRet As Integer = MessageBox.Show(
                    "Bạn có muốn lấy thép móng băng từ bảng thống kê không?",
                    "Thông báo", MessageBoxButton.YesNoCancel)

                ' Only Yes reads a new steel table. No and Cancel both continue with whatever
                ' ThepSan held, which is the empty CauKienInfor created with the form until a
                ' table has been read.
                If iRet = MessageBoxResult.Yes Then
                    ThepSan = DocBangTongHopThep.DocBangTH(Curs.Editor,
                                                          "Bang tong hop Cot thep mong bang")
                End If

                ' ===== Bước 3: Quét tính KL (DuToanMongBang_New) =====
                Dim klMongBang As New TKL_Mong_Bang
                ' The estimator writes its rows into dtg_Tong_KL, and GopKetQua then reads that
                ' grid back as the source of the merge.
                klMongBang.DuToanMongBang_New(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh,
                                              MBS, intersections_top, intersections_bot,
                                              ThepSan, countCount)

                ' ===== Bước 4: Gộp vào dtTongHop cho Tab 1 hiển thị + tính giá =====
                GopKetQua(dtg_Tong_KL, dtTongHop, "MÓNG BĂNG")
                HienThiTongHop()
                Me.Show()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Móng băng: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace,
                                "Lỗi")
            End Try
        End Using
    End Sub

#End Region

#Region "===== QUÉT MÓNG CỌC ====="
    Private Sub btn_mong_coc_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()
                Dim klMongCoc As New TKL_Mong_Coc
                klMongCoc.DuToanMongCoc_New(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "MÓNG CỌC")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Móng cọc: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT GIẰNG MÓNG ====="
    Private Sub btn_giang_mong_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' ===== Bước 1: Thu thập dữ liệu giằng móng chuyên môn =====
                Dim countCount As Integer = 0
                ' Same collection step as for strip footings, but done through TongHopGiangMongs;
                ' it refills the same two intersection fields.
                GMS = TongHopGiangMongs.TongHopMong(intersections_top,
                                                    intersections_bot,
                                                    countCount, False)
                If Not GMS.Any Then
                    MessageBox.Show("Không tìm thấy giằng móng nào trong bản vẽ.", "Thông báo")
                    Me.Show()
                    Exit Sub
                End If

                ' ===== Bước 2: Hỏi user có muốn lấy thép không =====
                Dim iRet As Integer = MessageBox.Show(
                    "Bạn có muốn lấy thép giằng móng từ bảng thống kê không?",
                    "Thông báo", MessageBoxButton.YesNoCancel)

                ' DocBangTHs returns a list of tables, which is kept in ThepGiang for the
                ' estimator. As with strip footings, only Yes replaces it.
                If iRet = MessageBoxResult.Yes Then
                    ThepGiang = DocBangTongHopThep.DocBangTHs(Curs.Editor,
                                                          "Thép giằng")
                End If

                ' Khởi tạo & quét
                Dim klGiangMong As New TKL_Giang_Mong
                klGiangMong.DuToanGiangMong_New(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh, GMS, intersections_top, intersections_bot, ThepGiang, countCount)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "GIẰNG MÓNG")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Giằng móng: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT CỘT ====="
    Private Sub btn_cot_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' Đọc checkbox và textbox chiều cao cột
                Dim caoCot As Double? = Nothing
                ' The height override is used only when the box is ticked and the text parses.
                ' Otherwise Nothing is passed and the scanner works without an override.
                If cCaoCot.IsChecked.GetValueOrDefault(False) Then
                    Dim dGiaTri As Double
                    ' A comma is turned into a point and the text is parsed with the invariant
                    ' culture, so "3,6" and "3.6" both give 3.6.
                    Dim sText As String = tbChieuCaoCot.Text.Replace(",", ".")
                    If Double.TryParse(sText, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dGiaTri) Then
                        caoCot = dGiaTri
                    End If
                End If

                ' Khởi tạo & quét
                _klCot.TKL_Cot_VALLAVAN(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh, caoCot)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "CỘT")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Cột: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT DẦM SÀN ====="
    Private Sub btn_dam_san_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' True when the first entry of the combo box is selected, and False for any other
                ' selection.
                Dim usingConcrete As Boolean = (cboUsingFloorConcrete.SelectedIndex = 0)

                Dim chieuDaySan As Double? = Nothing
                If cDaySan.IsChecked.GetValueOrDefault(False) Then
                    Dim dGiaTri As Double
                    Dim sText As String = tbChieuDaySan.Text.Replace(",", ".")
                    If Double.TryParse(sText, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, dGiaTri) Then
                        ' The box is read in millimetres, so 120 becomes 0.12. An unticked box or
                        ' unparseable text passes Nothing instead.
                        chieuDaySan = dGiaTri * 0.001 ' đổi mm → m
                    End If
                End If

                ' Khởi tạo & quét
                _klDamSan.TKL_Dam_San_VALLAVAN(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh, usingConcrete, chieuDaySan)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "DẦM SÀN")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Dầm sàn: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT TƯỜNG ====="
    Private Sub btn_tuong_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' Khởi tạo & quét
                _klTuong.TKL_Tuong_VALLAVAN(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "TƯỜNG")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Tường: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT BỂ ====="
    Private Sub btn_be_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' Khởi tạo & quét
                _klBe.TKL_Be_VALLAVAN(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "BỂ TỰ HOẠI")
                ' This scan files its rows under the heading "BỂ TỰ HOẠI", not "BỂ"; the two are
                ' separate entries in TieuDeNhom.
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Bể tự hoại: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT LANH TÔ ====="
    Private Sub btn_melronia_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' Khởi tạo & quét
                _klLanhTo.TKL_LanhTo_VALLAVAN(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "LANH TÔ")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Lanh tô: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT THANG BỘ ====="
    Private Sub btn_thang_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            Try
                Me.Hide()
                EnsureDataTable()

                ' Khởi tạo & quét
                _klThang.TKL_ThangBo_VALLAVAN(dtg_Tong_KL, txt_tong_gia_tri_cong_trinh)

                ' Gộp kết quả vào tổng hợp
                GopKetQua(dtg_Tong_KL, dtTongHop, "THANG BỘ")
                HienThiTongHop()
                Me.Show()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Me.Show()
                MessageBox.Show("Lỗi quét Thang bộ: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
            End Try
        End Using
    End Sub
#End Region

#Region "===== QUÉT TRẦN / LÁT SÀN (Tạm thời) ====="
    Private Sub btn_tran_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            MessageBox.Show("Chức năng đang phát triển.", "Thông báo")
        End Using

    End Sub

    Private Sub btn_lat_san_Click(sender As Object, e As RoutedEventArgs)
        Using EDs.DOC().LockDocument()
            MessageBox.Show("Chức năng đang phát triển.", "Thông báo")
        End Using

    End Sub
#End Region

#Region "===== HELPERS CHUNG ====="

    ''' <summary>
    ''' Gộp kết quả quét vào dtTongHop chung:
    '''   - Đọc dữ liệu từ DataGrid
    '''   - Nếu tiêu đề đã tồn tại → xóa dữ liệu cũ trước khi thêm mới (tránh trùng)
    '''   - Thêm dòng tiêu đề + toàn bộ dữ liệu
    ''' </summary>
    Private Sub GopKetQua(dtg As System.Windows.Controls.DataGrid, dtTH As System.Data.DataTable, tieuDe As String)
        ' Only a DataView source can be merged. A view with one row or none is ignored, because
        ' its first row is treated as the scanner's own heading and is never copied.
        Dim dv As System.Data.DataView = TryCast(dtg.ItemsSource, System.Data.DataView)
        If dv Is Nothing OrElse dv.Count <= 1 Then Exit Sub

        ' 1. Kiểm tra xem tiêu đề đã tồn tại trong dtTongHop chưa
        Dim startIdx As Integer = -1
        ' Headings are compared after trimming, and only the first matching row counts as the
        ' start of the group.
        For i As Integer = 0 To dtTH.Rows.Count - 1
            Dim noidung As String = (If(dtTH.Rows(i)("NoiDung"), "")).ToString.Trim
            If noidung = tieuDe Then
                startIdx = i
                Exit For
            End If
        Next

        ' 2. Nếu tiêu đề đã tồn tại: xóa từ tiêu đề đến trước tiêu đề nhóm kế tiếp
        If startIdx >= 0 Then
            ' Tìm index tiêu đề nhóm kế tiếp (hoặc cuối bảng)
            Dim endIdx As Integer = dtTH.Rows.Count - 1
            ' The old group runs from its heading to the row before the next recognised heading,
            ' or to the end of the table. Rows whose NoiDung is not in TieuDeNhom never end a
            ' group.
            For i As Integer = startIdx + 1 To dtTH.Rows.Count - 1
                Dim noidung As String = (If(dtTH.Rows(i)("NoiDung"), "")).ToString.Trim
                If Array.IndexOf(TieuDeNhom, noidung) >= 0 Then
                    ' Đây là tiêu đề nhóm khác → điểm dừng
                    endIdx = i - 1  ' Xóa đến dòng trước đó
                    Exit For
                End If
            Next

            ' Xóa từ endIdx ngược về startIdx
            For i As Integer = endIdx To startIdx Step -1
                ' Rows are removed from the end backwards so earlier indexes stay valid. For
                ' example, with rows [MÓNG ĐƠN, a1, a2, CỘT, c1], rescanning MÓNG ĐƠN gives start
                ' 0 and end 2. Rows 2, 1 and 0 are removed, and the new group is then appended
                ' after c1, so a rescanned group moves to the end of the table.
                dtTH.Rows.RemoveAt(i)
            Next
        End If

        ' 3. Thêm dòng tiêu đề
        Dim rowHead As System.Data.DataRow = dtTH.NewRow
        rowHead("NoiDung") = tieuDe
        dtTH.Rows.Add(rowHead)

        ' 4. Thêm tất cả dòng dữ liệu (bỏ qua dòng tiêu đề đầu tiên)
        For i As Integer = 1 To dv.Count - 1
            ' Row 0 of the scanner view is skipped because the heading row added just above takes
            ' its place.
            Dim newRow As System.Data.DataRow = dtTH.NewRow
            ' Columns are copied by position up to the smaller of the two column counts. Extra
            ' scanner columns are dropped, and combined-table columns the scanner lacks stay
            ' empty.
            Dim n As Integer = Math.Min(dv.Table.Columns.Count, dtTH.Columns.Count) - 1
            For j As Integer = 0 To n
                ' Nulls and DBNull become empty strings, so every copied cell is text, as the
                ' combined table's string columns expect.
                newRow(j) = If(dv(i).Row(j) Is Nothing OrElse dv(i).Row(j) Is DBNull.Value, "", dv(i).Row(j).ToString)
            Next
            dtTH.Rows.Add(newRow)
        Next
    End Sub

#End Region

#Region "===== DATAGRID ROW FORMATTING ====="

    ''' <summary>Tô màu tiêu đề nhóm trong dtg_Tong_KL</summary>
    Private Sub dtg_Tong_KL_LoadingRow(sender As Object, e As DataGridRowEventArgs)
        ' LoadingRow also fires when a row container is reused during scrolling, so both branches
        ' set every styled property instead of relying on defaults.
        Dim rowView As System.Data.DataRowView = TryCast(e.Row.Item, System.Data.DataRowView)
        If rowView Is Nothing Then Exit Sub

        Dim noidung As String = (If(rowView("NoiDung"), "")).ToString.Trim

        ' Kiểm tra có phải tiêu đề nhóm không
        If Array.IndexOf(TieuDeNhom, noidung) >= 0 Then
            ' A row counts as a group heading when its trimmed NoiDung matches one of the
            ' TieuDeNhom entries exactly.
            e.Row.Background = New SolidColorBrush(Color.FromRgb(79, 129, 189))
            e.Row.Foreground = Brushes.White
            e.Row.FontWeight = FontWeights.Bold
            e.Row.FontSize = 14
        Else
            e.Row.Background = Brushes.White
            e.Row.Foreground = Brushes.Black
            e.Row.FontWeight = FontWeights.Normal
            e.Row.FontSize = 14
        End If
    End Sub

#End Region

#Region "===== XUẤT / COPY EXCEL ====="

    ''' <summary>
    ''' The export and copy buttons share one check: when Kiem_Tra_Ban_Quyen99 returns False, the
    ''' Active_main dialog is shown modally and the action is skipped.
    ''' </summary>
    Private Sub btn_xuat_excel_Click(sender As Object, e As RoutedEventArgs)

        Dim fTest As New Active_main

        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If
        mdll_TKL.Xuat_tl_excel_WPF(dtg_Tong_KL)
    End Sub

    Private Sub btn_copy_excel_Click(sender As Object, e As RoutedEventArgs)
        Dim fTest As New Active_main

        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If

        ' Đọc trực tiếp từ ItemsSource
        Dim dv As DataView = TryCast(dtg_Tong_KL.ItemsSource, DataView)
        ' Copying reads the grid's current view, so only rows passing its filter and sort are
        ' copied. An empty source, or one that is not a DataView, copies nothing.
        If dv Is Nothing OrElse dv.Count = 0 Then Exit Sub

        ' Tạo chuỗi TSV (Tab-Separated Values) để paste vào Excel
        Dim clipboardStr As New List(Of String)
        For Each rowView As DataRowView In dv
            Dim rowVals As New List(Of String)
            ' Every column of the underlying table is written, including TenCK, SoLuong and the
            ' size columns.
            For j As Integer = 0 To dv.Table.Columns.Count - 1
                rowVals.Add(If(rowView.Row(j) Is Nothing OrElse rowView.Row(j) Is DBNull.Value, "", rowView.Row(j).ToString))
            Next
            ' Cells are joined with tabs and rows with line feeds, a layout that pastes straight
            ' into spreadsheet cells.
            clipboardStr.Add(String.Join(vbTab, rowVals))
        Next

        ' Copy vào Clipboard
        Clipboard.SetText(String.Join(vbLf, clipboardStr))
        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub

#End Region

#End Region

#Region "===== TAB 2 — TỔNG HỢP VL-NC-M ====="

    ''' <summary>Đọc giá trị từ TextBox (hỗ trợ cả dấu . và ,)</summary>
    Private Function ParseTextBox(tb As System.Windows.Controls.TextBox, defaultVal As Double) As Double
        ' Commas are read as decimal points, and the invariant culture fixes the point as the
        ' separator, so "12,5" gives 12.5. Text that still fails to parse returns the default.
        Dim s As String = tb.Text.Replace(",", ".")
        Dim v As Double
        If Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, v) Then
            Return v
        End If
        Return defaultVal
    End Function

    ''' <summary>Tính hệ số GT-LN-VAT từ 3 textbox (hệ số = tích của 3 lớp phần trăm)</summary>
    Private Function GetGTLNVATFactor() As Double
        Dim gt As Double = ParseTextBox(tbGT, 10.9)
        Dim ln As Double = ParseTextBox(tbLN, 12.0)
        Dim vat As Double = ParseTextBox(tbVAT, 8.0)
        ' The three percentages compound rather than add: 10, 10 and 10 give 1.1 × 1.1 × 1.1 =
        ' 1.331, not 1.30.
        Return (1 + gt / 100) * (1 + ln / 100) * (1 + vat / 100)
    End Function

    ''' <summary>
    ''' Tính toán VL-NC-M tổng hợp từ dtTongHop.
    ''' </summary>
    Private Sub TinhTongHopVLNCM()
        ' The whole breakdown is rebuilt on every call and the norm and price files are reloaded,
        ' so nothing from an earlier call is reused except what is in dtTongHop.
        If dtTongHop Is Nothing OrElse dtTongHop.Rows.Count = 0 Then
            MessageBox.Show("Chưa có dữ liệu khối lượng. Hãy quét cấu kiện trước.", "Thông báo")
            Exit Sub
        End If

        Try
            ' === Bước 1: Load dữ liệu tham chiếu ===
            Dim listDinhMuc As List(Of DuToan.DinhMuc) = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            Dim listGiaThang As List(Of DuToan.DinhMuc) = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
            Dim listDinhMucDemo As List(Of DuToan.DinhMuc) = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(listDinhMuc)
            Dim strGiaTri_gt As String = tbGT.Text.Trim
            Dim strGiaTri_ln As String = tbLN.Text.Trim
            Dim strGiaTri_vat As String = tbVAT.Text.Trim

            DuToan.TinhDonGia.Calculate(listDinhMucDemo, listDinhMuc, listGiaThang, Mat_Bang_Dam.Maths.CDouble(strGiaTri_gt, 0), Mat_Bang_Dam.Maths.CDouble(strGiaTri_ln, 0), Mat_Bang_Dam.Maths.CDouble(strGiaTri_vat, 0))

            ' === Bước 2: Tạo DataTable cho tab 2 ===
            dtVLNCM = New System.Data.DataTable
            Dim columns As String() = {"STT", "MaHieu", "TenVatTu", "DonVi", "KhoiLuong", "DonGia", "ThanhTien", "Loai"}
            For Each col As String In columns
                dtVLNCM.Columns.Add(col, GetType(String))
            Next

            ' === Bước 3: Tính hệ số GT-LN-VAT (3 tầng) ===
            Dim gt As Double = Mat_Bang_Dam.Maths.CDouble(strGiaTri_gt, 0)
            Dim ln As Double = Mat_Bang_Dam.Maths.CDouble(strGiaTri_ln, 0)
            Dim vat As Double = Mat_Bang_Dam.Maths.CDouble(strGiaTri_vat, 0)
            ' Same compounding as GetGTLNVATFactor, but it uses Maths.CDouble with zero as the
            ' fallback, so an unreadable box counts as 0 percent.
            Dim factor As Double = (1 + gt / 100) * (1 + ln / 100) * (1 + vat / 100)

            ' === Bước 4: Gộp chi phí từ từng dòng dtTongHop qua VLNCM của cấu kiện ===
            ' Dictionary: MaHieu → [KhoiLuong, DonGia(baseCost)]
            Dim dictVLNCM As New Dictionary(Of String, Double())
            ' Both dictionaries are keyed by the resource or work code. dictVLNCM holds the total
            ' quantity at index 0 and the unit price at index 1; dictName holds the name, unit and
            ' type code for the same key.
            Dim dictName As New Dictionary(Of String, String())
            Dim tongVL As Double = 0
            Dim tongNC As Double = 0
            Dim tongM As Double = 0

            For i As Integer = 0 To dtTongHop.Rows.Count - 1
                Dim row As System.Data.DataRow = dtTongHop.Rows(i)
                Dim maHieu As String = (If(row("MaHieu"), "")).ToString.Trim
                Dim strCong As String = (If(row("Cong"), "")).ToString.Trim
                Dim tenHangMuc As String = (If(row("NoiDung"), "")).ToString.Trim
                Dim donVi As String = (If(row("DonVi"), "")).ToString.Trim
                Dim strThanhTien As String = (If(row("ThanhTien"), "")).ToString.Trim

                ' Heading rows, rows without a code, and rows whose quantity is not positive are
                ' skipped, so they add nothing to any total.
                If String.IsNullOrEmpty(maHieu) OrElse String.IsNullOrEmpty(strCong) Then Continue For
                Dim dCong As Double
                If Not Double.TryParse(strCong.Replace(",", ""), dCong) Then Continue For
                If dCong <= 0.00001 Then Continue For

                ' Base cost (đã trừ GT-LN-VAT): chuẩn hóa về giá thô để tách tỉ lệ VL/NC/M
                Dim baseCost As Double = 0
                If Not String.IsNullOrEmpty(strThanhTien) Then Double.TryParse(strThanhTien.Replace(",", ""), baseCost)
                ' ThanhTien in dtTongHop already includes the percentages, so dividing by the
                ' factor gives the direct cost; for example, 1,331,000 with a factor of 1.331
                ' gives 1,000,000. A factor near zero leaves the amount unchanged.
                Dim baseRaw As Double = If(factor > 0.001, baseCost / factor, baseCost)

                ' Tìm VLNCM trong DinhMuc (dùng .Eq() để tránh lỗi Unicode precomposed)
                Dim items As List(Of DuToan.DinhMuc) = listDinhMuc.Where(Function(x) mdl_MongDonNew.Eq(x.MaHieu, maHieu)).ToList
                ' Norm items are matched on code. When several share the code, the one whose work
                ' name equals the row's NoiDung is taken, otherwise the first.
                Dim chosenItem As DuToan.DinhMuc = Nothing
                If items.Count > 1 Then
                    chosenItem = items.FirstOrDefault(Function(x) mdl_MongDonNew.Eq(x.TenCongViec, tenHangMuc))
                    If chosenItem Is Nothing Then chosenItem = items(0)
                ElseIf items.Count = 1 Then
                    chosenItem = items(0)
                End If

                ' === Chia giá thô thành VL/NC/M theo VLNCM định mức thực tế của cấu kiện ===
                If chosenItem IsNot Nothing AndAlso chosenItem.VLNCM IsNot Nothing AndAlso chosenItem.VLNCM.Count > 0 Then
                    ' Gộp giá cấu kiện: sum(DM*he_so*gia_thang) trước,
                    ' rồi mới tính tỉ lệ VL/NC/M.
                    Dim giaVL_ct As Double = 0
                    Dim giaNC_ct As Double = 0
                    Dim giaM_ct As Double = 0
                    For Each dmCT As DuToan.DinhMuc In chosenItem.VLNCM
                        ' Each component's cost per unit of work is norm × coefficient × monthly
                        ' price. These sums serve only as weights for the split below.
                        Dim giaTri As Double = dmCT.DM * dmCT.HeSo * dmCT.GiaThang
                        Select Case dmCT.LoaiDinhMuc
                            Case DuToan.LoaiDinhMuc.VL : giaVL_ct += giaTri
                            Case DuToan.LoaiDinhMuc.NC : giaNC_ct += giaTri
                            Case DuToan.LoaiDinhMuc.M : giaM_ct += giaTri
                        End Select
                    Next

                    Dim tongGia_ct As Double = giaVL_ct + giaNC_ct + giaM_ct
                    ' Example: component costs of VL 600, NC 300 and M 100 give weights of 0.6,
                    ' 0.3 and 0.1, so a direct cost of 1,000,000 adds 600,000, 300,000 and
                    ' 100,000. If the components cost nothing, the whole amount goes to materials.
                    If tongGia_ct > 0.001 Then
                        ' Chuẩn hóa baseRaw theo tỷ lệ VL/NC/M nguyên gốc của cấu kiện
                        tongVL += baseRaw * (giaVL_ct / tongGia_ct)
                        tongNC += baseRaw * (giaNC_ct / tongGia_ct)
                        tongM += baseRaw * (giaM_ct / tongGia_ct)
                    Else
                        tongVL += baseRaw
                    End If

                    ' Gộp vật liệu (giá gốc cấu kiện, không chuẩn hóa) vào DataTable tổng
                    For Each dm As DuToan.DinhMuc In chosenItem.VLNCM
                        Dim maHieuCon As String = (If(dm.MaHieu, "")).Trim
                        If String.IsNullOrEmpty(maHieuCon) Then Continue For
                        ' Resource quantity is the work quantity times norm and coefficient, for
                        ' example 10 × 1.05 × 1 = 10.5. It is summed over every row that uses the
                        ' same resource code.
                        Dim khoiLuong As Double = dCong * dm.DM * dm.HeSo
                        Dim donGiaCT As Double = dm.GiaThang
                        Dim loaiText As String = "VL"
                        Select Case dm.LoaiDinhMuc
                            Case DuToan.LoaiDinhMuc.VL : loaiText = "VL"
                            Case DuToan.LoaiDinhMuc.NC : loaiText = "NC"
                            Case DuToan.LoaiDinhMuc.M : loaiText = "M"
                        End Select
                        If dictVLNCM.ContainsKey(maHieuCon) Then
                            dictVLNCM(maHieuCon)(0) += khoiLuong
                        Else
                            ' A resource's unit price comes from its first occurrence only. Later
                            ' rows add quantity but never change the price, name, unit or type.
                            dictVLNCM(maHieuCon) = {khoiLuong, donGiaCT}
                            dictName(maHieuCon) = {If(dm.TenCongViec, ""), If(dm.DonVi, ""), loaiText}
                        End If
                    Next
                Else
                    ' Không có VLNCM → xếp toàn bộ vào VL
                    tongVL += baseRaw
                    ' Without a breakdown, the whole direct cost counts as material, and the row
                    ' itself becomes one material line priced at its DonGia divided by the factor.
                    Dim donGiaRaw As Double = 0
                    Dim strDonGia As String = (If(row("DonGia"), "")).ToString.Trim
                    If Not String.IsNullOrEmpty(strDonGia) Then Double.TryParse(strDonGia.Replace(",", ""), donGiaRaw)
                    Dim baseDonGRaw As Double = If(factor > 0.001, donGiaRaw / factor, donGiaRaw)

                    If dictVLNCM.ContainsKey(maHieu) Then
                        dictVLNCM(maHieu)(0) += dCong
                    Else
                        dictVLNCM(maHieu) = {dCong, baseDonGRaw}
                        dictName(maHieu) = {tenHangMuc, donVi, "VL"}
                    End If
                End If
            Next

            ' === Bước 5: Đổ dữ liệu vào DataTable tổng (nhóm VL trước, NC, M sau) ===
            ' Sắp xếp: VL trước, sau đó NC, cuối cùng M. Trong từng nhóm sắp xếp theo MaHieu.
            Dim orderedCodes As List(Of String) = dictName.
                OrderBy(Function(x) If(x.Value(2) = "VL", 0, If(x.Value(2) = "NC", 1, 2))).
                ThenBy(Function(x) x.Key).
                Select(Function(x) x.Key).
                ToList()

            ' Codes are ordered material first, then labour, then machine, with any other type
            ' code also sorted last, and by code within each type; the heading insertion below
            ' depends on this order.
            Dim stt As Integer = 0
            Dim lastLoai As String = ""

            For Each maHieu As String In orderedCodes
                Dim khoiLuong As Double = dictVLNCM(maHieu)(0)
                Dim baseCost As Double = dictVLNCM(maHieu)(1)
                ' Line amounts here are quantity × the unit price stored in the dictionary, while
                ' tongVL, tongNC and tongM come from the Tab 1 amounts split by weight.
                Dim thanhTien As Double = khoiLuong * baseCost
                Dim info As String() = dictName(maHieu)
                Dim loai As String = info(2)

                ' Thêm dòng nhóm khi chuyển loại mới
                If loai <> lastLoai Then
                    ' Because codes are sorted by type, each type's heading row is inserted once,
                    ' just before that type's first line.
                    lastLoai = loai
                    Dim rowNhom As System.Data.DataRow = dtVLNCM.NewRow()
                    Select Case loai
                        Case "VL" : rowNhom("TenVatTu") = "VẬT LIỆU"
                        Case "NC" : rowNhom("TenVatTu") = "NHÂN CÔNG"
                        Case "M" : rowNhom("TenVatTu") = "MÁY"
                    End Select
                    dtVLNCM.Rows.Add(rowNhom)
                End If

                stt += 1
                Dim row As System.Data.DataRow = dtVLNCM.NewRow()
                row("STT") = stt.ToString
                row("MaHieu") = maHieu
                row("TenVatTu") = info(0)
                row("DonVi") = info(1)
                ' Quantity keeps up to two decimals. The money columns use group separators, and a
                ' zero price or amount shows no digits.
                row("KhoiLuong") = khoiLuong.ToString("0.##")
                row("DonGia") = baseCost.ToString("#,###")
                row("ThanhTien") = thanhTien.ToString("#,###")
                row("Loai") = loai
                dtVLNCM.Rows.Add(row)
            Next

            ' === Bước 6: Hiển thị ===
            dtg_VLNCM.ItemsSource = dtVLNCM.DefaultView

            ' === Bước 7: Tính tổng chi phí trực tiếp VL + NC + M ===
            Dim tongTrucTiep As Double = tongVL + tongNC + tongM
            ' Direct cost is the sum of the three split totals, which are the Tab 1 amounts with
            ' the percentages removed.
            txt_tong_VL.Text = "Tổng vật liệu: " & tongVL.ToString("#,###") & " VNĐ"
            txt_tong_NC.Text = "Tổng nhân công: " & tongNC.ToString("#,###") & " VNĐ"
            txt_tong_M.Text = "Tổng máy: " & tongM.ToString("#,###") & " VNĐ"
            txt_tong_TrucTiep.Text = "Tổng chi phí trực tiếp (VL+NC+M): " & tongTrucTiep.ToString("#,###") & " VNĐ"

            ' === Bước 8: Kiểm tra checkbox GT-LN-VAT trước khi cộng gián tiếp/lợi nhuận/thuế ===
            Dim applyGTLNVAT As Boolean = chkApplyGTLNVAT.IsChecked.GetValueOrDefault(True)
            If applyGTLNVAT Then
                ' Áp GT-LN-VAT vào (theo thứ tự, lũy tiến)
                Dim tongGianTiep As Double = tongTrucTiep * (gt / 100)
                ' Each charge is taken on the running total, so the final figure equals direct
                ' cost × factor. With 1,000,000 and 10 percent each, the charges are 100,000, then
                ' 110,000, then 121,000, for a total of 1,331,000.
                Dim tongLoiNhuan As Double = (tongTrucTiep + tongGianTiep) * (ln / 100)
                Dim tongVAT As Double = (tongTrucTiep + tongGianTiep + tongLoiNhuan) * (vat / 100)
                Dim tongCongVaThue As Double = tongTrucTiep + tongGianTiep + tongLoiNhuan + tongVAT

                txt_GT.Text = "Chi phí gián tiếp (" & gt.ToString("0.#") & "%): " & tongGianTiep.ToString("#,###") & " VNĐ"
                txt_LN.Text = "Lợi nhuận (" & ln.ToString("0.#") & "%): " & tongLoiNhuan.ToString("#,###") & " VNĐ"
                txt_VAT.Text = "Thuế VAT (" & vat.ToString("0.#") & "%): " & tongVAT.ToString("#,###") & " VNĐ"
                txt_tong_VLNCM.Text = "Tổng cộng (sau GT+LN+VAT): " & tongCongVaThue.ToString("#,###") & " VNĐ"
            Else
                ' Không áp GT-LN-VAT: xóa nội dung GT/LN/VAT
                txt_GT.Text = "Chi phí gián tiếp: —"
                txt_LN.Text = "Lợi nhuận: —"
                txt_VAT.Text = "Thuế VAT: —"
                txt_tong_VLNCM.Text = "Tổng cộng VL+NC+M (giá thô): " & tongTrucTiep.ToString("#,###") & " VNĐ"
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Lỗi tính tổng VL-NC-M: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
        End Try
    End Sub

    ''' <summary>
    ''' Cập nhật Tab 1: chỉ cập nhật ĐƠN GIÁ và THÀNH TIỀN theo hệ số GT-LN-VAT.
    ''' CÔNG (khối lượng) and NỘI DUNG giữ nguyên. Dùng factor chia: giá mới / giá cũ.
    ''' Bỏ qua nếu dtTongHop chưa có dữ liệu hoặc hệ số không đổi.
    ''' </summary>
    Private Sub CapNhatTabPage1()
        ' Rescales Tab 1 prices after the percentage boxes change, treating _prevFactor as the
        ' factor the current prices were built with.
        If dtTongHop Is Nothing OrElse dtTongHop.Rows.Count = 0 Then Exit Sub

        Try
            Dim mới As Double = GetGTLNVATFactor()
            ' Khởi tạo _prevFactor lần đầu (giá ở Tab1 đã với hệ số GT-LN-VAT từ trước)
            If _prevFactor < 0.001 Then
                ' On first use the current factor is assumed to be the one already in the prices,
                ' so this first call changes nothing.
                _prevFactor = mới
            End If

            ' An unchanged factor leaves the rows alone, so pressing recalculate twice does not
            ' compound the change.
            If Math.Abs(_prevFactor - mới) < 0.0001 Then Exit Sub  ' Không đổi

            ' Tỉ lệ = giá mới / giá cũ
            Dim tyLe As Double = mới / _prevFactor

            ' Example: prices built with 1.331, and boxes that now give 1.21, yield a ratio of
            ' 0.909…, so a DonGia of 1,331 becomes 1,210 and ThanhTien is recomputed as that price
            ' × quantity. The new factor is stored only after every row is updated.
            For i As Integer = 0 To dtTongHop.Rows.Count - 1
                Dim row As System.Data.DataRow = dtTongHop.Rows(i)
                Dim strDonGiaCu As String = (If(row("DonGia"), "")).ToString.Trim
                Dim strCong As String = (If(row("Cong"), "")).ToString.Trim

                ' Heading rows and rows without a price or quantity are left unchanged.
                If String.IsNullOrEmpty(strDonGiaCu) OrElse String.IsNullOrEmpty(strCong) Then Continue For

                Dim donGiaCu As Double
                If Not Double.TryParse(strDonGiaCu.Replace(",", ""), donGiaCu) Then Continue For

                Dim dCong As Double
                If Not Double.TryParse(strCong.Replace(",", ""), dCong) Then Continue For

                ' Đơn giá mới = đơn giá cũ × tỉ lệ
                Dim donGiaMới As Double = donGiaCu * tyLe
                row("DonGia") = donGiaMới.ToString("#,###")

                ' Thành tiền = Khối lượng × Đơn giá mới
                row("ThanhTien") = (donGiaMới * dCong).ToString("#,###")
            Next

            ' Lưu factor mới để lần sau cập nhật tiếp
            _prevFactor = mới

            ' Reset ItemsSource để force DataGrid refresh (binding không tự nhận row mutation)
            dtg_Tong_KL.ItemsSource = Nothing
            ' Clearing and resetting ItemsSource makes the grid redraw the rows whose cells
            ' changed in place.
            dtg_Tong_KL.ItemsSource = dtTongHop.DefaultView

            ' Tính lại tổng giá trị công trình
            HienThiTongHop()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Lỗi cập nhật TabPage1: " & ex.Message, "Lỗi")
        End Try
    End Sub

    ''' <summary>
    ''' Sets _prevFactor before the breakdown, so a later recalculation measures change from the
    ''' factor in effect now. It then computes the breakdown without touching Tab 1. Selecting the
    ''' second tab afterwards raises SelectionChanged, which runs TinhTongHopVLNCM again if that tab
    ''' was not already selected.
    ''' </summary>
    Private Sub btn_tong_hop_VLNCM_Click(sender As Object, e As RoutedEventArgs)
        ' Kiểm tra bản quyền
        Dim fTest As New Active_main
        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If

        ' Khởi tạo _prevFactor nếu chưa có (giá ở Tab1 đã với hệ số hiện tại)
        If _prevFactor < 0.001 Then
            _prevFactor = GetGTLNVATFactor()
        End If

        ' Chỉ tính tổng hợp — KHÔNG cập nhật Tab1 (Tab1 đã có hệ số riêng, tránh nhân đôi)
        TinhTongHopVLNCM()

        ' Chuyển sang Tab 2
        TabControl1.SelectedItem = TabPage2
    End Sub

    ''' <summary>
    ''' Bắt sự kiện chuyển tab: 
    ''' - Tab 2: tính tổng VT-NC-M.
    ''' - Tab 3: tự load bảng giá vật tư khi chuyển qua lần đầu.
    ''' </summary>
    Private Sub TabControl1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' SelectionChanged bubbles up from grids and combo boxes inside the tabs, so only events
        ' whose original source is a TabControl are handled here.
        If Not TypeOf e.OriginalSource Is System.Windows.Controls.TabControl Then Exit Sub
        If TabControl1.SelectedItem Is TabPage2 Then
            ' Khi chuyển qua tab 2, tính tổng hợp
            If dtTongHop IsNot Nothing AndAlso dtTongHop.Rows.Count > 0 Then
                If _prevFactor < 0.001 Then
                    _prevFactor = GetGTLNVATFactor()
                End If
                TinhTongHopVLNCM()
            End If
        ElseIf TabControl1.SelectedItem Is TabPage3 Then
            ' Khi chuyển qua tab 3, tự load bảng giá vật tư
            If dtBangGia Is Nothing OrElse dtBangGia.Rows.Count = 0 Then
                ' The price table loads only the first time, or when it is empty, so edits already
                ' made in it survive later tab switches.
                LoadBangGia()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking or clearing the box only changes the totals text, but the whole breakdown is rebuilt
    ''' to produce it.
    ''' </summary>
    Private Sub chkApplyGTLNVAT_Changed(sender As Object, e As RoutedEventArgs)
        If dtTongHop IsNot Nothing AndAlso dtTongHop.Rows.Count > 0 Then
            TinhTongHopVLNCM()
        End If
    End Sub

    ''' <summary>
    ''' Tính lại GT-LN-VAT: cập nhật Tab 1 (đơn giá + thành tiền) rồi tính tổng VT-NC-M.
    ''' </summary>
    Private Sub btnTinhLaiGTLNVAT_Click(sender As Object, e As RoutedEventArgs)
        ' Tab 1 is rescaled first, so the breakdown that follows divides the new amounts by the
        ' new factor.
        If dtTongHop IsNot Nothing AndAlso dtTongHop.Rows.Count > 0 Then
            CapNhatTabPage1()
            TinhTongHopVLNCM()
        End If
    End Sub

    ''' <summary>Định dạng màu hàng nhóm trong dtg_VLNCM</summary>
    Private Sub dtg_VLNCM_LoadingRow(sender As Object, e As DataGridRowEventArgs)
        ' Same reuse rule as the first grid: both branches set every property. Heading rows are
        ' those whose TenVatTu is one of the three group names written by TinhTongHopVLNCM.
        Dim rowView As System.Data.DataRowView = TryCast(e.Row.Item, System.Data.DataRowView)
        If rowView Is Nothing Then Exit Sub

        Dim tenvt As String = (If(rowView("TenVatTu"), "")).ToString.Trim
        Dim nhomTenList As String() = {"VẬT LIỆU", "NHÂN CÔNG", "MÁY"}
        If Array.IndexOf(nhomTenList, tenvt) >= 0 Then
            ' Hàng nhóm: tô màu theo loại
            Select Case tenvt
                Case "VẬT LIỆU" : e.Row.Background = New SolidColorBrush(Color.FromRgb(66, 153, 225))   ' xanh dương
                Case "NHÂN CÔNG" : e.Row.Background = New SolidColorBrush(Color.FromRgb(102, 187, 106))  ' xanh lá
                Case "MÁY" : e.Row.Background = New SolidColorBrush(Color.FromRgb(255, 167, 38))    ' cam
            End Select
            e.Row.Foreground = Brushes.White
            e.Row.FontWeight = FontWeights.Bold
            e.Row.FontSize = 14
        Else
            e.Row.Background = Brushes.White
            e.Row.Foreground = Brushes.Black
            e.Row.FontWeight = FontWeights.Normal
            e.Row.FontSize = 14
        End If
    End Sub

    Private Sub btn_xuat_excel_VLNCM_Click(sender As Object, e As RoutedEventArgs)
        Dim fTest As New Active_main
        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If
        ' Both buttons in this group run the same check before handing the grid to mdll_TKL for
        ' export or copy.
        mdll_TKL.XuatExcelDataGrid(dtg_VLNCM, "VL-NC-M")
    End Sub

    Private Sub btn_copy_VLNCM_Click(sender As Object, e As RoutedEventArgs)
        Dim fTest As New Active_main
        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If
        mdll_TKL.CopyDataGridToClipboard(dtg_VLNCM)
    End Sub

#End Region

#Region "===== TAB 3 — BẢNG GIÁ VẬT TƯ ====="

    Private dtBangGia As System.Data.DataTable
    ''' <summary>
    ''' Zero marks the factor as not yet known. Whichever of CapNhatTabPage1, the breakdown button
    ''' or the tab switch runs first sets it to the factor from the current boxes.
    ''' </summary>
    Private _prevFactor As Double = 0  ' Hệ số GT-LN-VAT trước đó (0 = chưa khởi tạo)

    ''' <summary>File lưu giá tùy chỉnh (format: MaHieu\tGiaThang\tTenVatTu)</summary>
    Private Shared ReadOnly CustomPriceFile As String = Path.Combine(Path.GetTempPath(), "Data\vallaVan_GiaThangTuyChinh.txt")

    Private Sub btn_xuat_excel_BangGia_Click(sender As Object, e As RoutedEventArgs)
        Dim fTest As New Active_main
        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If
        mdll_TKL.XuatExcelDataGrid(dtg_BangGia, "BangGiaVatTu")
    End Sub

    Private Sub btn_copy_BangGia_Click(sender As Object, e As RoutedEventArgs)
        Dim fTest As New Active_main
        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If
        mdll_TKL.CopyDataGridToClipboard(dtg_BangGia)
    End Sub

    ''' <summary>
    ''' Load bảng giá vật tư vào TabPage3.
    ''' Dữ liệu gốc từ TaiFileGiaThang(), giá tùy chỉnh override từ file.
    ''' </summary>
    Private Sub LoadBangGia()
        ' Builds the price table from the monthly price file and lays any saved custom prices over
        ' it, while keeping the file price in GiaGoc for comparison.
        Try
            Dim listVatTu As List(Of DuToan.DinhMuc) = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
            If listVatTu Is Nothing OrElse listVatTu.Count = 0 Then
                txt_banggia_info.Text = "Không tìm thấy file giá tháng!"
                Exit Sub
            End If

            ' Load giá tùy chỉnh nếu có
            Dim customGia As New Dictionary(Of String, String())
            If File.Exists(CustomPriceFile) Then
                Dim lines() As String = File.ReadAllLines(CustomPriceFile)
                ' Each line holds a code, a price and a name separated by tabs. Shorter lines are
                ' skipped, and a later line for the same code replaces an earlier one.
                For Each line As String In lines
                    Dim parts() As String = line.Split({vbTab}, StringSplitOptions.None)
                    If parts.Length >= 3 Then
                        customGia(parts(0).Trim()) = {parts(1).Trim(), parts(2).Trim()}
                    End If
                Next
            End If

            ' Tạo DataTable
            dtBangGia = New System.Data.DataTable
            dtBangGia.Columns.Add("STT", GetType(String))
            dtBangGia.Columns.Add("MaHieu", GetType(String))
            dtBangGia.Columns.Add("TenVatTu", GetType(String))
            dtBangGia.Columns.Add("DonVi", GetType(String))
            dtBangGia.Columns.Add("GiaGoc", GetType(String))
            dtBangGia.Columns.Add("GiaThang", GetType(String))
            dtBangGia.Columns.Add("Loai", GetType(String))

            Dim stt As Integer = 0
            For Each vt As DuToan.DinhMuc In listVatTu
                stt += 1
                Dim strLoai As String = "VL"
                Select Case vt.LoaiDinhMuc
                    Case DuToan.LoaiDinhMuc.VL : strLoai = "VL"
                    Case DuToan.LoaiDinhMuc.NC : strLoai = "NC"
                    Case DuToan.LoaiDinhMuc.M : strLoai = "M"
                End Select

                ' Mặc định tên từ file giá tháng
                Dim tenVatTu As String = If(vt.TenCongViec, "")
                Dim giaThang As Double = vt.GiaThang

                ' Ghi đè nếu có tùy chỉnh
                If customGia.ContainsKey(vt.MaHieu) Then
                    ' A custom entry replaces both the price and the name. A custom price that
                    ' cannot be parsed becomes zero.
                    Dim giaMoi As Double = 0
                    Double.TryParse(customGia(vt.MaHieu)(0).Replace(",", ""), giaMoi)
                    giaThang = giaMoi
                    tenVatTu = customGia(vt.MaHieu)(1)
                End If

                Dim row As System.Data.DataRow = dtBangGia.NewRow()
                row("STT") = stt.ToString
                row("MaHieu") = If(vt.MaHieu, "")
                row("TenVatTu") = tenVatTu
                row("DonVi") = If(vt.DonVi, "")
                row("GiaGoc") = vt.GiaThang.ToString("#,###")
                row("GiaThang") = giaThang.ToString("#,###")
                row("Loai") = strLoai
                dtBangGia.Rows.Add(row)
            Next

            ' The grid is bound to DefaultView, the same view the search box filters.
            dtg_BangGia.ItemsSource = dtBangGia.DefaultView
            txt_banggia_count.Text = "Tổng: " & stt & " vật tư/nhân công/máy"
            Dim coCustom As Boolean = customGia.Count > 0
            txt_banggia_info.Text = If(coCustom, "Đang dùng giá tùy chỉnh (" & customGia.Count & " mục). ", "") &
                                    "Sửa cột 'Giá tháng' rồi nhấn 'Cập nhật giá' để áp dụng."

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Lỗi load bảng giá: " & ex.Message, "Lỗi")
        End Try
    End Sub

    ''' <summary>
    ''' Cập nhật giá: đồng bộ giá tùy chỉnh vào dịnh mức, bảng giá, tổng hợp.
    ''' Chạy lại TP1 (Cập nhật Tab 1) + TP2 (Tính tổng vật tư) để giá mới lan truyền.
    ''' </summary>
    Private Sub btn_CapNhatGia_Click(sender As Object, e As RoutedEventArgs)
        ' Both tables are needed: the price table to read edits from, and dtTongHop to reprice.
        If dtBangGia Is Nothing OrElse dtBangGia.Rows.Count = 0 Then Exit Sub
        If dtTongHop Is Nothing OrElse dtTongHop.Rows.Count = 0 Then
            MessageBox.Show("Chưa có dữ liệu khối lượng. Hãy quét khối lượng trước!", "Thông báo")
            Exit Sub
        End If

        Try
            ' === Bước 1: Đọc giá tùy chỉnh từ bảng giá + ghi file ===
            Dim dictGiaThang As New Dictionary(Of String, Double)
            Dim dictTenMoi As New Dictionary(Of String, String)
            Dim countDaSua As Integer = 0
            Dim listDong As New List(Of String)

            ' Every priced row goes into the dictionaries, but only rows whose price differs from
            ' the file price by more than 0.5 are written to the custom file. A gap of a few
            ' tenths from rounding therefore does not count as an edit.
            For Each riRow As System.Data.DataRow In dtBangGia.Rows
                Dim maHieu As String = (If(riRow("MaHieu"), "")).ToString.Trim
                Dim strGiaGoc As String = (If(riRow("GiaGoc"), "")).ToString.Trim
                Dim strGiaThang As String = (If(riRow("GiaThang"), "")).ToString.Trim
                Dim tenVatTu As String = (If(riRow("TenVatTu"), "")).ToString.Trim
                If String.IsNullOrEmpty(maHieu) Then Continue For

                Dim giaThang As Double = 0
                Double.TryParse(strGiaThang.Replace(",", ""), giaThang)
                dictGiaThang(maHieu) = giaThang
                dictTenMoi(maHieu) = tenVatTu

                Dim giaGoc As Double = 0
                Double.TryParse(strGiaGoc.Replace(",", ""), giaGoc)
                If Math.Abs(giaThang - giaGoc) > 0.5 Then
                    countDaSua += 1
                    listDong.Add(maHieu & vbTab & giaThang.ToString() & vbTab & tenVatTu)
                End If
            Next

            ' Ghi file
            Dim thuMuc As String = Path.GetDirectoryName(CustomPriceFile)
            If Not Directory.Exists(thuMuc) Then Directory.CreateDirectory(thuMuc)
            ' With no edits left, the custom file is deleted, so a later LoadBangGia falls back to
            ' the file prices.
            If listDong.Count > 0 Then
                File.WriteAllLines(CustomPriceFile, listDong)
            ElseIf File.Exists(CustomPriceFile) Then
                File.Delete(CustomPriceFile)
            End If

            ' === Bước 2: Đồng bộ giá mới vào dữ liệu gốc ===
            ' Đồng bộ: GiaThang (file gốc) ← giá tùy chỉnh
            Dim listDinhMuc As List(Of DuToan.DinhMuc) = DuToan.TaiFileDinhMuc.TaiFile(Nothing)
            Dim listGiaThang As List(Of DuToan.DinhMuc) = DuToan.TaiFileDinhMuc.TaiFileGiaThang()
            ' The edited prices and names are written onto the freshly loaded monthly list before
            ' Calculate, so the norm unit prices are recomputed with them.
            For Each dmCT As DuToan.DinhMuc In listGiaThang
                If dictGiaThang.ContainsKey(dmCT.MaHieu) Then
                    dmCT.GiaThang = dictGiaThang(dmCT.MaHieu)
                End If
                If dictTenMoi.ContainsKey(dmCT.MaHieu) Then
                    dmCT.TenCongViec = dictTenMoi(dmCT.MaHieu)
                End If
            Next
            Dim listDemo As List(Of DuToan.DinhMuc) = DuToan.TaiFileDinhMuc.TaiFileKhoiLuongDemo(listDinhMuc)
            ' Unlike the breakdown, this step takes the percentages from the stored settings, not
            ' from the text boxes.
            Dim dnMuc As String = GetType(DuToan.DinhMuc).GetType.Namespace
            Dim giaTri_gt As String = GetSetting(dnMuc, "Setting", "cpGT", "10.9")
            Dim giaTri_ln As String = GetSetting(dnMuc, "Setting", "cpLN", "12.0")
            Dim giaTri_vat As String = GetSetting(dnMuc, "Setting", "cpVAT", "8.0")
            DuToan.TinhDonGia.Calculate(
                listDemo, listDinhMuc, listGiaThang,
                Mat_Bang_Dam.Maths.CDouble(giaTri_gt, 0),
                Mat_Bang_Dam.Maths.CDouble(giaTri_ln, 0),
                Mat_Bang_Dam.Maths.CDouble(giaTri_vat, 0))

            ' === TP1: Cập nhật tổng hợp ===
            ' Lấy danh sách đơn giá và mã hiệu sau khi tính
            Dim listGia_thu3 As List(Of Double) = listDemo.Select(Function(x) x.DonGia).ToList()
            Dim listMaHieu_thu3 As List(Of String) = listDemo.Select(Function(x) x.MaHieu).ToList()
            ' Each Tab 1 row with a code and quantity gets the recomputed unit price of the first
            ' demo item with the same code. Rows whose code is not found keep their old price.
            For i As Integer = 0 To dtTongHop.Rows.Count - 1
                Dim row As System.Data.DataRow = dtTongHop.Rows(i)
                Dim maHieu As String = (If(row("MaHieu"), "")).ToString.Trim
                Dim strCong As String = (If(row("Cong"), "")).ToString.Trim
                If String.IsNullOrEmpty(maHieu) OrElse String.IsNullOrEmpty(strCong) Then Continue For
                Dim dCong As Double = 0
                If Not Double.TryParse(strCong.Replace(",", ""), dCong) Then Continue For

                Dim idx As Integer = listMaHieu_thu3.IndexOf(maHieu)
                If idx < 0 Then Continue For

                Dim donGiaMoi As Double = listGia_thu3(idx)
                row("DonGia") = donGiaMoi.ToString("#,###")
                ' ThanhTien is rebuilt from the new unit price and the row's quantity.
                row("ThanhTien") = (donGiaMoi * dCong).ToString("#,###")
            Next

            ' Reset ItemsSource để DataGrid refresh TP1+TP2
            dtg_Tong_KL.ItemsSource = Nothing
            ' Rebinding makes the grid redraw the repriced rows. The breakdown then runs after Tab
            ' 1 is repriced, so it splits the new amounts.
            dtg_Tong_KL.ItemsSource = dtTongHop.DefaultView
            HienThiTongHop()

            ' === TP2: Tính lại tổng vật tư ===
            TinhTongHopVLNCM()

            txt_banggia_info.Text = "Đã cập nhật giá! (" & countDaSua & " mục đã sửa)"
            MessageBox.Show("Đã cập nhật giá thành công!" & vbCrLf & countDaSua & " mục đã thay đổi.", "Thông báo")

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Lỗi cập nhật giá: " & ex.Message & vbCrLf & ex.StackTrace, "Lỗi")
        End Try
    End Sub


    ''' <summary>
    ''' Reset về giá gốc: xóa file tùy chỉnh + cập nhật TP1+TP2.
    ''' </summary>
    Private Sub btn_ResetGia_Click(sender As Object, e As RoutedEventArgs)
        ' Deleting the file and clearing dtBangGia makes LoadBangGia rebuild from file prices
        ' only, so every GiaThang equals GiaGoc.
        If File.Exists(CustomPriceFile) Then File.Delete(CustomPriceFile)
        dtBangGia = Nothing
        LoadBangGia()
        ' Cập nhật TP1+TP2 về giá gốc
        If dtTongHop IsNot Nothing AndAlso dtTongHop.Rows.Count > 0 Then
            ' With no edits, the price update writes no custom file and reprices Tab 1 from file
            ' prices. Its own status text is then replaced on the next line.
            btn_CapNhatGia_Click(sender, e)
        End If
        txt_banggia_info.Text = "Đã reset về giá gốc và cập nhật TP1+TP2."
    End Sub

    ''' <summary>Tô màu dòng có giá khác giá gốc</summary>
    Private Sub dtg_BangGia_LoadingRow(sender As Object, e As DataGridRowEventArgs)
        ' Marks a row when its current price differs from the file price by more than 0.5, the
        ' same test the price update uses to count edits.
        Dim rowView As DataRowView = TryCast(e.Row.Item, DataRowView)
        If rowView Is Nothing Then Exit Sub

        Dim strGocVal As String = (If(rowView("GiaGoc"), "")).ToString.Replace(",", "")
        Dim strThangVal As String = (If(rowView("GiaThang"), "")).ToString.Replace(",", "")
        Dim giaGoc As Double = 0
        Dim giaThang As Double = 0
        Double.TryParse(strGocVal, giaGoc)
        Double.TryParse(strThangVal, giaThang)

        If Math.Abs(giaThang - giaGoc) > 0.5 Then
            e.Row.Background = New SolidColorBrush(Color.FromRgb(255, 249, 196))  ' vàng nhạt
            e.Row.FontWeight = FontWeights.SemiBold
        Else
            e.Row.Background = Brushes.White
            e.Row.FontWeight = FontWeights.Normal
        End If
        e.Row.Foreground = Brushes.Black
        e.Row.FontSize = 14
    End Sub

    ''' <summary>Tìm kiếm theo MaHieu hoặc TenVatTu</summary>
    Private Sub tbTimKiem_TextChanged(sender As Object, e As TextChangedEventArgs)
        If dtBangGia Is Nothing Then Exit Sub
        Dim tuKhoa As String = tbTimKiem.Text.Trim
        Dim dv As DataView = dtBangGia.DefaultView
        If String.IsNullOrEmpty(tuKhoa) Then
            dv.RowFilter = ""
        Else
            ' Bỏ các ký tự đặc biệt trong LIKE
            Dim sb As New System.Text.StringBuilder()
            For Each ch As Char In tuKhoa
                Select Case ch
                    Case "'"c : sb.Append("''")
                    Case "["c, "]"c, "*"c, "%"c : sb.Append("[").Append(ch).Append("]")
                    Case Else : sb.Append(ch)
                End Select
            Next
            Dim safeKeyword As String = sb.ToString()
            ' The filter matches the keyword anywhere in the code or the name. An empty keyword
            ' clears the filter.
            dv.RowFilter = "MaHieu LIKE '%" & safeKeyword & "%' OR TenVatTu LIKE '%" & safeKeyword & "%'"
        End If
        dtg_BangGia.ItemsSource = dv
        ' The count shows the rows passing the filter against all rows in the table.
        txt_banggia_count.Text = "Hiển thị: " & dv.Count & " / " & dtBangGia.Rows.Count & " mục"
    End Sub

    ''' <summary>
    ''' Clearing the text raises TextChanged, which removes the filter.
    ''' </summary>
    Private Sub btnXoaTimKiem_Click(sender As Object, e As RoutedEventArgs)
        tbTimKiem.Text = ""
    End Sub
    ''' <summary>
    ''' Same as Save As, but it proposes the .esp extension; the open dialog accepts both
    ''' extensions.
    ''' </summary>
    Private Sub btn_Ex_Norsalio_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim sfd As New SaveFileDialog With {
                .Filter = "Khối lượng vallaVan (*.esp)|*.esp|Tất cả (*.*)|*.*",
                .Title = "Lưu file khối lượng"
            }
            If Not String.IsNullOrEmpty(_currentFilePath) Then
                sfd.FileName = Path.GetFileName(_currentFilePath)
            Else
                sfd.FileName = "KhoiLuong_DuAn.esp"
            End If

            If sfd.ShowDialog() <> True Then Return
            EnsureDataTable()
            dtTongHop.TableName = "KhoiLuong"
            dtTongHop.WriteXml(sfd.FileName, System.Data.XmlWriteMode.WriteSchema)
            _currentFilePath = sfd.FileName

            ' Cập nhật title
            Me.Title = "Khối lượng dự án — " & Path.GetFileName(sfd.FileName)
            MessageBox.Show("Đã lưu: " & sfd.FileName, "Thông báo")
        Catch ex As System.Exception
            MessageBox.Show("Lỗi lưu file: " & ex.Message, "Lỗi")
        End Try
    End Sub
#End Region


#Region "===== NHÃN DÁN ====="

    Private Sub btn_XuatExcelTongHop_Click(sender As Object, e As RoutedEventArgs)
        Dim fTest As New Active_main
        If Not fTest.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fTest)
            Exit Sub
        End If

        ' A small topmost window shows progress while the export runs on the UI thread.
        Dim win As New System.Windows.Window With {
            .Title = "Đang xuất Excel tổng hợp...",
            .Width = 400,
            .Height = 130,
            .WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen,
            .WindowStyle = System.Windows.WindowStyle.ToolWindow,
            .ResizeMode = System.Windows.ResizeMode.NoResize,
            .Topmost = True
        }

        Dim pnl As New System.Windows.Controls.StackPanel With {.Margin = New System.Windows.Thickness(15)}
        Dim lblMsg As New System.Windows.Controls.TextBlock With {
            .Text = "Đang chuẩn bị dữ liệu...",
            .FontSize = 13,
            .Margin = New System.Windows.Thickness(0, 0, 0, 8)
        }
        Dim pb As New System.Windows.Controls.ProgressBar With {
            .Minimum = 0, .Maximum = 100, .Value = 0,
            .Height = 22
        }
        pnl.Children.Add(lblMsg)
        pnl.Children.Add(pb)
        win.Content = pnl
        win.Show()

        ' Hàm update progress
        Dim doProgress As Action(Of String, Integer) = Sub(msg As String, pct As Integer)
                                                           ' Invoking an empty action at Background priority
                                                           ' makes the dispatcher first finish pending
                                                           ' higher-priority work, including layout and
                                                           ' rendering, so the new text and bar value appear
                                                           ' before the export continues.
                                                           lblMsg.Text = msg
                                                           pb.Value = pct
                                                           ' Nhường cho UI render
                                                           win.Dispatcher.Invoke(Sub()
                                                                                 End Sub, System.Windows.Threading.DispatcherPriority.Background)
                                                       End Sub

        Try
            doProgress("Đang load bảng giá...", 5)
            ' The price table is loaded and the breakdown computed only when they are missing, so
            ' the export uses the tables already shown.
            If dtBangGia Is Nothing Then LoadBangGia()

            If (dtVLNCM Is Nothing OrElse dtVLNCM.Rows.Count = 0) AndAlso (dtTongHop IsNot Nothing AndAlso dtTongHop.Rows.Count > 0) Then
                doProgress("Đang tính tổng hợp VL-NC-M...", 10)
                TinhTongHopVLNCM()
            End If

            doProgress("Đang xuất ra Excel (4 sheets)...", 20)
            ' The progress action is passed on so the export can report its own steps in the same
            ' window.
            mdll_TKL.XuatExcelTongHop(dtTongHop, dtVLNCM, dtBangGia, doProgress)

            doProgress("Hoàn tất!", 100)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show("Lỗi xuất Excel: " & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Lỗi")
        Finally
            ' The progress window is closed in Finally, so it disappears whether the export
            ' finishes or throws.
            win.Close()
        End Try
    End Sub

#End Region


End Class
