' A WPF update window checks a remote version file, lets the user choose the latest or an older
' package, and installs it after closing the acad and @sxCAD processes. It can also restore a
' backup zip. Window_Loaded builds the version combo box, subscribes to the UpdateManager events
' and then awaits CheckForUpdates, which fills _updateInfo. OnVersionChanged rewrites
' _updateInfo.DownloadUrl and the button texts whenever the selection changes. btnUpdate's caption
' text doubles as its state: the click handler compares it to decide whether to close, recheck or
' install. Progress and completion arrive through OnProgressChanged and OnUpdateCompleted, and
' both marshal their work onto the UI thread.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Documents
Imports System.IO
Imports System.Reflection
Imports System.IO.Compression
Imports System.Text
Imports System.Threading.Tasks
Imports System.Threading
Imports System.Linq

''' <summary>
''' Interaction logic for Frm_UpdateWPF.xaml
''' </summary>
Partial Public Class Frm_UpdateWPF


    ' --- Cấu hình đường dẫn ---
    Private ReadOnly _updateManager As New UpdateManager()
    ''' <summary>
    ''' Stays Nothing until the first successful CheckForUpdates. OnVersionChanged and the install
    ''' path both read and change this shared object, so DownloadUrl always reflects the current
    ''' combo box choice.
    ''' </summary>
    Private _updateInfo As UpdateManager.UpdateInfo

    Private ReadOnly CONST_VERSION_URL As String = "https://updates.example/sxcad/update/version.sxc"
    ''' <summary>
    ''' Path.Combine adds no second separator because Return_App_Path already ends with a backslash.
    ''' These field initializers call an instance method, which works because instance field
    ''' initializers run as part of the constructor.
    ''' </summary>
    Private ReadOnly LOCAL_VERSION_PATH As String = Path.Combine(Return_App_Path(), "version.sxc")
    Private ReadOnly ZIP_STORAGE_PATH As String = Path.Combine(Return_App_Path(), "sxcad.zip")
    ''' <summary>
    ''' Packages are extracted straight into the folder that holds this assembly, so extraction
    ''' overwrites the installed files in place.
    ''' </summary>
    Private ReadOnly EXTRACT_PATH As String = Return_App_Path()

    Public Sub New()
        ' Khởi tạo các thành phần của giao diện
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Takes the executing assembly's location, strips it to its directory and appends a backslash
    ''' if one is missing. For example, D:\Tools\Upd.dll yields D:\Tools\. Callers concatenate file
    ''' names directly onto this result, as StartAutoCAD does with acad.exe, so the trailing
    ''' separator is required.
    ''' </summary>
    Public Function Return_App_Path() As String

        Dim pathString As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        pathString = System.IO.Path.GetDirectoryName(pathString)
        ' GetDirectoryName returns a root such as D:\ with its backslash already present, so the
        ' check avoids doubling it.
        If Right(pathString, 1) <> "\" Then
            pathString = pathString & "\"
        End If
        Return pathString
    End Function

    ''' <summary>
    ''' Index 0 must stay the "sxcad.zip" entry. The selection default below and the FileName tests
    ''' in OnVersionChanged and OnUpdateCompleted all treat that exact name as the latest package.
    ''' </summary>
    Private Sub InitializeVersionComboBox()
        cboVersions.Items.Clear()

        ' 1. Phiên bản Online (Mới nhất)
        cboVersions.Items.Add(New VersionItem("Phiên bản mới nhất", "sxcad.zip"))

        ' 2. Các phiên bản cũ
        cboVersions.Items.Add(New VersionItem("Phiên bản cũ (1)", "sxcad1.zip"))
        cboVersions.Items.Add(New VersionItem("Phiên bản cũ (2)", "sxcad2.zip"))
        cboVersions.Items.Add(New VersionItem("Phiên bản cũ (3)", "sxcad3.zip"))
        cboVersions.Items.Add(New VersionItem("Phiên bản cũ (4)", "sxcad4.zip"))

        cboVersions.DisplayMemberPath = "Name"
        ' Setting the index here raises no handler, because OnVersionChanged is subscribed only on
        ' the next line.
        cboVersions.SelectedIndex = 0 ' Mặc định chọn bản mới nhất

        ' Gán sự kiện thay đổi để cập nhật nút bấm
        AddHandler cboVersions.SelectionChanged, AddressOf OnVersionChanged
    End Sub

    ''' <summary>
    ''' Xử lý khi người dùng chọn phiên bản khác trong Combobox
    ''' </summary>
    Private Sub OnVersionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Selection changes made before a check finishes do nothing. CheckForUpdates calls this
        ' method directly afterwards to apply whatever is selected at that point.
        If _updateInfo Is Nothing OrElse _updateInfo.DownloadUrl Is Nothing Then Return

        Dim selectedItem = TryCast(cboVersions.SelectedItem, VersionItem)
        If selectedItem Is Nothing Then Return

        ' Cập nhật URL tải xuống tương ứng với phiên bản được chọn
        Const CONST_BASE_URL As String = "https://updates.example/sxcad/update/"
        ' The download address is the fixed base followed by the item's file name. For example,
        ' choosing the "(2)" entry points the download at the base address plus sxcad2.zip.
        _updateInfo.DownloadUrl = CONST_BASE_URL & selectedItem.FileName

        ' Cập nhật giao diện dựa trên việc chọn bản mới hay bản cũ
        If selectedItem.FileName <> "sxcad.zip" Then
            ' Trường hợp chọn bản cũ để cài đặt
            lblTitle.Text = $"Đã chọn: {selectedItem.Name}"
            ' Any older package can always be installed, whether or not the online version is
            ' newer.
            btnUpdate.Content = "Cài đặt ngay"
            btnUpdate.IsEnabled = True
        Else
            ' Trường hợp chọn bản mới nhất (trả về trạng thái ban đầu)
            If _updateInfo.IsUpdateAvailable Then
                ' Reselecting the latest entry restores the captions that a check would produce.
                ' The "Hoàn tất" caption makes the next click close the window.
                lblTitle.Text = $"Phiên bản V{_updateInfo.OnlineVersion}"
                btnUpdate.Content = $"Cập nhật ngay (V{_updateInfo.OnlineVersion})"
            Else
                lblTitle.Text = "Chưa có phiên bản mới hơn."
                btnUpdate.Content = "Hoàn tất"
            End If
            btnUpdate.IsEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Holds one combo box entry. Name is displayed through DisplayMemberPath, and FileName is
    ''' appended to the base download address.
    ''' </summary>
    Private Class VersionItem
        Public Property Name As String
        Public Property FileName As String
        Public Sub New(name As String, fileName As String)
            Me.Name = name
            Me.FileName = fileName
        End Sub
    End Class

#Region "Logic Update"

    ''' <summary>
    ''' The order here matters. The combo box and event handlers must exist before CheckForUpdates
    ''' runs, because the check calls OnVersionChanged and the manager may raise progress events.
    ''' </summary>
    Private Async Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' Kích hoạt cửa sổ lên trên cùng khi mở
        Me.Topmost = True
        Me.Activate()
        Me.Focus()
        ' Briefly making the window topmost and then clearing the flag brings it to the front once
        ' without keeping it above other windows.
        Me.Topmost = False ' Tắt topmost để không che các ứng dụng khác

        ' Ban đầu khóa nút cập nhật
        btnUpdate.IsEnabled = False
        ' The button stays disabled until CheckForUpdates or OnVersionChanged re-enables it, which
        ' prevents a click while _updateInfo is still Nothing.
        btnUpdate.Content = "Đang kiểm tra..."

        ' 1. Khởi tạo ComboBox
        InitializeVersionComboBox()

        ' 2. Đăng ký sự kiện từ UpdateManager
        AddHandler _updateManager.ProgressChanged, AddressOf OnProgressChanged
        ' These handlers are added on every Loaded event. A second Loaded on the same instance
        ' would subscribe them twice.
        AddHandler _updateManager.UpdateCompleted, AddressOf OnUpdateCompleted

        ' 3. Kiểm tra cập nhật
        Await CheckForUpdates()
    End Sub

    ''' <summary>
    ''' Also serves as the retry action for the "Thử lại" caption. Any exception, including a failed
    ''' release-notes fetch, lands in the catch block. The catch leaves the button on "Thử lại", so
    ''' the next click calls this method again.
    ''' </summary>
    Private Async Function CheckForUpdates() As Task
        Try
            ' Sử dụng manager để kiểm tra
            _updateInfo = Await _updateManager.CheckForUpdateAsync(LOCAL_VERSION_PATH, CONST_VERSION_URL)

            ' Đồng bộ giao diện ComboBox với kết quả kiểm tra
            OnVersionChanged(Nothing, Nothing)

            ' Tải và hiển thị nội dung thông báo (Release Notes) dưới dạng RTF
            If Not String.IsNullOrEmpty(_updateInfo.InfoUrl) Then
                ' Release notes are loaded only when the manager supplies an InfoUrl. An empty
                ' result is ignored inside LoadRtfContent.
                Dim rtfContent = Await _updateManager.GetReleaseNotesAsync(_updateInfo.InfoUrl)
                LoadRtfContent(rtfContent)
            End If

            ' When no update is available, the caption stays "Hoàn tất" unless the user asks to
            ' reinstall. Answering Yes changes the caption to "Cài đặt lại", which the click
            ' handler treats as an ordinary install of the selected package.
            If Not _updateInfo.IsUpdateAvailable Then
                ' The first line of the local version file, trimmed, is shown. A missing file is
                ' reported as "Unknown".
                Dim localVer As String = If(File.Exists(LOCAL_VERSION_PATH), File.ReadAllLines(LOCAL_VERSION_PATH)(0).Trim(), "Unknown")
                Dim result As MessageBoxResult = MessageBox.Show(Me, $"Bạn đang sử dụng phiên bản mới nhất: {localVer}" & vbNewLine & "Bạn có muốn cài đặt lại không?", "Thông báo!", MessageBoxButton.YesNo, MessageBoxImage.Information)
                If result = MessageBoxResult.Yes Then
                    btnUpdate.Content = "Cài đặt lại"
                    btnUpdate.IsEnabled = True
                End If
            End If
        Catch ex As Exception
            ' This MessageBox has no owner, unlike the other dialogs in the check.
            MessageBox.Show($"Lỗi khi kiểm tra cập nhật: {ex.Message}", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
            btnUpdate.Content = "Thử lại"
            btnUpdate.IsEnabled = True
        End Try
    End Function

    ''' <summary>
    ''' Tải nội dung RTF vào RichTextBox
    ''' </summary>
    Private Sub LoadRtfContent(rtfContent As String)
        ' Tries to parse the text as RTF into the whole document range. If parsing throws, the raw
        ' text is shown as a single plain paragraph instead.
        Try
            If String.IsNullOrEmpty(rtfContent) Then Return
            ' A range spanning ContentStart to ContentEnd makes Load replace the entire document
            ' rather than insert into it.
            Dim textRange = New TextRange(rtbOutput.Document.ContentStart, rtbOutput.Document.ContentEnd)
            Using stream As New MemoryStream(Encoding.UTF8.GetBytes(rtfContent))
                textRange.Load(stream, DataFormats.Rtf)
            End Using
        Catch ex As Exception
            ' Nếu thất bại (do nội dung cũ không phải RTF), coi là văn bản thô
            ClearOutput()
            ' ClearOutput runs first, so nothing partly loaded from the failed RTF attempt remains
            ' above the plain text.
            AppendOutput(rtfContent)
        End Try
    End Sub

    Private Sub ClearOutput()
        rtbOutput.Document.Blocks.Clear()
    End Sub

    ''' <summary>
    ''' Each call adds a new paragraph with small vertical margins and light gray text, then scrolls
    ''' to the end so the latest line stays visible.
    ''' </summary>
    Private Sub AppendOutput(text As String)
        ' Hàm thêm dữ liệu - Làm đẹp cho phần Log-output
        Dim paragraph As New Paragraph(New Run(text))
        paragraph.Margin = New Thickness(0, 2, 0, 2)
        paragraph.Foreground = New SolidColorBrush(Color.FromRgb(&HD9, &HDB, &HDD))
        rtbOutput.Document.Blocks.Add(paragraph)
        rtbOutput.ScrollToEnd()
    End Sub

    ''' <summary>
    ''' May be raised from a worker thread. Dispatcher.Invoke runs the control updates synchronously
    ''' on the UI thread.
    ''' </summary>
    Private Sub OnProgressChanged(percentage As Integer, message As String)
        ' Cập nhật % trên thanh bar và thông tin label phần trăm
        Dispatcher.Invoke(Sub()
                              ' The percentage is written unchanged to both the bar and the label.
                              ' Any clamping has to happen in the caller.
                              ProgressBar1.Value = percentage
                              labelPhanTram.Text = $"{percentage}%"
                              Label1.Text = message
                          End Sub)
    End Sub

    ''' <summary>
    ''' Completion handler for an install. Only on success does it rewrite or remove the local
    ''' version file and offer to start acad.exe. Either way, it re-enables the button with a
    ''' caption that the click handler recognises.
    ''' </summary>
    Private Sub OnUpdateCompleted(success As Boolean, message As String)
        Dispatcher.Invoke(Sub()
                              If success Then
                                  AppendOutput("Cập nhật hoàn tất thành công!")
                                  Label1.Text = "Cập nhật thành công!"
                                  Label1.Foreground = New SolidColorBrush(Color.FromRgb(&H32, &HCD, &H32)) ' LimeGreen

                                  ' Cập nhật file version.sxc
                                  If _updateInfo.DownloadUrl Is Nothing OrElse _updateInfo.DownloadUrl.EndsWith("/sxcad.zip", StringComparison.OrdinalIgnoreCase) Then
                                      ' The online version is recorded only when the latest
                                      ' package was installed, meaning the URL is Nothing or ends
                                      ' in /sxcad.zip.
                                      File.WriteAllText(LOCAL_VERSION_PATH, _updateInfo.OnlineVersion)
                                  Else
                                      ' After installing an older package the version file is
                                      ' deleted, so the local record never claims the online
                                      ' version. The next check then reports the local version as
                                      ' "Unknown".
                                      File.Delete(LOCAL_VERSION_PATH)
                                  End If

                                  btnUpdate.Content = "Hoàn tất"
                                  btnUpdate.IsEnabled = True

                                  Dim result As MessageBoxResult = MessageBox.Show("Cài đặt cập nhật hoàn tất" & vbNewLine & "Có nhiều lựa chọn, cảm ơn bạn đã lựa chọn sxCAD!", "Thông báo!", MessageBoxButton.OK)

                                  ' With only an OK button, this result is OK unless the box is
                                  ' dismissed another way.
                                  If result = MessageBoxResult.OK Then
                                      ' Khởi động lại AutoCAD
                                      StartAutoCAD()
                                  End If
                              Else
                                  ' The failure path leaves the version file untouched and
                                  ' switches the caption to "Thử lại", so the next click runs a
                                  ' fresh check instead of reinstalling.
                                  AppendOutput($"Lỗi: {message}")
                                  Label1.Text = "Cập nhật thất bại."
                                  Label1.Foreground = New SolidColorBrush(Color.FromRgb(&HFF, 0, 0)) ' Red
                                  btnUpdate.Content = "Thử lại"
                                  btnUpdate.IsEnabled = True
                              End If
                          End Sub)
    End Sub

    ''' <summary>
    ''' Đóng AutoCAD bằng cách gửi lệnh kết thúc cửa sổ
    ''' </summary>
    Private Sub KillProcessAutoCAD()
        ' Asks every acad process to close through its main window first, giving open drawings a
        ' chance to prompt. It then polls every 500 ms and force-kills whatever is left after
        ' 10000 ms. This all runs on the calling thread.
        Try
            Dim processName As String = "acad"
            Dim processes() As Process = Process.GetProcessesByName(processName)

            ' With no acad process running, the method returns without waiting.
            If processes.Length = 0 Then Return

            Dim closed As Boolean = False
            For Each proc As Process In processes
                ' CloseMainWindow only posts a close request. The loop below checks by process
                ' name whether the processes have actually gone.
                proc.CloseMainWindow()
                closed = True
            Next

            If closed Then
                Dim timeout As Integer = 10000
                Dim startTime As Integer = Environment.TickCount

                ' The process list is re-read on each pass, so processes that exit early drop out.
                ' The loop ends as soon as none remain.
                While Process.GetProcessesByName(processName).Length > 0
                    If Environment.TickCount - startTime > timeout Then
                        For Each proc As Process In Process.GetProcessesByName(processName)
                            proc.Kill()
                        Next
                        Exit While
                    End If
                    ' Environment.TickCount is compared by subtraction, so the elapsed time stays
                    ' correct even when the counter wraps.
                    Thread.Sleep(500)
                End While
            End If
        Catch ex As Exception
            MessageBox.Show($"Lỗi khi yêu cầu đóng AutoCAD: {ex.Message}. Vui lòng đóng thủ công.", "Thông báo", MessageBoxButton.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Đóng tiến trình @sxCAD.exe đang chạy
    ''' </summary>
    Private Sub KillProcessSxCAD()
        Try
            Dim processName As String = "@sxCAD"
            Dim targetExePath As String = Path.Combine(Return_App_Path(), "@sxCAD.exe")
            Dim processes() As Process = Process.GetProcessesByName(processName)

            For Each proc As Process In processes
                Try
                    ' Only an @sxCAD process whose executable is the one in this assembly's folder
                    ' is killed. Copies running from other folders are left alone. Reading
                    ' MainModule can throw, and that error is swallowed per process so the loop
                    ' carries on.
                    If String.Equals(proc.MainModule.FileName, targetExePath, StringComparison.OrdinalIgnoreCase) Then
                        proc.Kill()
                        ' Waits up to 5000 ms so the executable file is more likely to be released
                        ' before the package overwrites it.
                        proc.WaitForExit(5000)
                    End If
                Catch ex As Exception
                    ' Bỏ qua nếu không có quyền truy cập MainModule
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Khởi động lại AutoCAD nếu file tồn tại
    ''' </summary>
    Private Sub StartAutoCAD()
        Try
            ' Starts acad.exe only if it sits beside this assembly. Otherwise, and on any launch
            ' error, nothing happens.
            Dim exePath As String = Return_App_Path() & "acad.exe"
            If File.Exists(exePath) Then
                Process.Start(exePath)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Giao diện"

    Private Sub TitleBar_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The four picture handlers each open a fixed web address through the shell's default handler.
    ''' </summary>
    Private Sub pic_sxCAD_Click(sender As Object, e As MouseButtonEventArgs)
        System.Diagnostics.Process.Start("http://updates.example/")
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As MouseButtonEventArgs)
        System.Diagnostics.Process.Start("https://zalo.me/0000000000")
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As MouseButtonEventArgs)
        System.Diagnostics.Process.Start("https://www.facebook.com/examplepage")
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As MouseButtonEventArgs)
        System.Diagnostics.Process.Start("https://www.youtube.com/@examplechannel/featured")
    End Sub

    ''' <summary>
    ''' Scales the hovered border by 1.15 around its own centre. For example, a 40×40 border scales
    ''' about (20, 20), so it grows evenly on every side.
    ''' </summary>
    Private Sub SocialIcon_MouseEnter(sender As Object, e As MouseEventArgs)
        Dim socialIcon As Border = TryCast(sender, Border)
        If socialIcon IsNot Nothing Then
            socialIcon.Background = New SolidColorBrush(Color.FromRgb(&H2E, &H34, &H40))
            ' Hiệu ứng phóng to nhẹ
            socialIcon.RenderTransform = New ScaleTransform(1.15, 1.15, socialIcon.ActualWidth / 2, socialIcon.ActualHeight / 2)
        End If
    End Sub

    ''' <summary>
    ''' Clearing RenderTransform removes the scale that MouseEnter applied.
    ''' </summary>
    Private Sub SocialIcon_MouseLeave(sender As Object, e As MouseEventArgs)
        Dim socialIcon As Border = TryCast(sender, Border)
        If socialIcon IsNot Nothing Then
            socialIcon.Background = Brushes.Transparent
            ' Thu nhỏ lại trạng thái ban đầu
            socialIcon.RenderTransform = Nothing
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Dispatches on the current caption: "Hoàn tất" closes the window, "Thử lại" rechecks, and any
    ''' other caption installs the package at _updateInfo.DownloadUrl.
    ''' </summary>
    Private Async Sub btnUpdate_Click(sender As Object, e As RoutedEventArgs)
        ' These exact strings must match the captions set elsewhere in this class, or a click
        ' falls through to the install path.
        If CStr(btnUpdate.Content) = "Hoàn tất" Then
            Me.Close()
            Return
        End If

        If CStr(btnUpdate.Content) = "Thử lại" Then
            Await CheckForUpdates()
            Return
        End If

        ' Nhắc người dùng đóng AutoCAD trước khi cập nhật
        Dim confirmResult = MessageBox.Show("Hệ thống sẽ đóng AutoCAD để cập nhật. Bạn có chắc chắn muốn tiếp tục?", "Xác nhận", MessageBoxButton.YesNo, MessageBoxImage.Question)
        If confirmResult = MessageBoxResult.Yes Then
            ' Nhắc lưu bản vẽ
            If Process.GetProcessesByName("acad").Length > 0 Then
                Dim r = MessageBox.Show("Vui lòng lưu các bản vẽ đang mở trước khi tiếp tục. Nhấn OK để đóng AutoCAD và cập nhật.", "Cảnh báo", MessageBoxButton.OKCancel, MessageBoxImage.Warning)
                ' Cancelling the save reminder aborts the whole update before anything is closed.
                If r = MessageBoxResult.OK Then KillProcessAutoCAD() Else Return
            End If

            ' The @sxCAD process is killed even when acad was not running, so its executable is
            ' free to be replaced.
            KillProcessSxCAD()
            btnUpdate.IsEnabled = False
            btnUpdate.Content = "Đang cập nhật..."
            ClearOutput()

            ' Tự động SAO LƯU trước khi cập nhật để tránh mất bản cũ
            AppendOutput("Đang xử lý sao lưu an toàn...")
            Try
                Dim backupFolder = Path.Combine(Return_App_Path(), "Backup")
                ' The backup runs on a pool thread to keep the UI responsive. It is aimed at the
                ' Backup subfolder, which is where the restore dialog later looks for Backup_*.zip
                ' files.
                Await Task.Run(Sub() _updateManager.BackupCurrentVersion(Return_App_Path(), backupFolder))
                AppendOutput("Đã sao lưu phiên bản cũ thành công.")
            Catch ex As Exception
                ' A failed backup is only logged, and the download still goes ahead.
                AppendOutput($"Cảnh báo sao lưu: {ex.Message}")
            End Try

            AppendOutput("Bắt đầu tải xuống...")
            ' This awaits the download only. The success or failure captions, and re-enabling the
            ' button, come solely from OnUpdateCompleted.
            Await _updateManager.DownloadAndExtractAsync(_updateInfo.DownloadUrl, ZIP_STORAGE_PATH, EXTRACT_PATH)
        End If
    End Sub

    Private Async Sub btnRestore_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Hiển thị dialog chọn bản sao lưu
            Dim backupFolder = Path.Combine(Return_App_Path(), "Backup")

            ' A missing folder and an empty folder each give their own message and return before
            ' any dialog is built.
            If Not Directory.Exists(backupFolder) Then
                MessageBox.Show(Me, "Không tìm thấy thư mục Backup." & vbNewLine & "Chưa có bản sao lưu nào.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If

            ' Lấy danh sách các file backup và sắp xếp theo thời gian tạo (mới nhất trước)
            Dim backupFiles = Directory.GetFiles(backupFolder, "Backup_*.zip") _
                                       .OrderByDescending(Function(f) File.GetCreationTime(f)) _
                                       .ToList()

            If backupFiles.Count = 0 Then
                MessageBox.Show(Me, "Không tìm thấy bản sao lưu nào trong thư mục Backup.", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                Return
            End If

            ' Tạo dialog chọn file (dạng ListBox đơn giản)
            Dim dialog As New Window With {
        .Title = "Chọn bản sao lưu để khôi phục",
        .Width = 450,
        .Height = 350,
        .WindowStartupLocation = WindowStartupLocation.CenterOwner,
        .Owner = Me,
        .Background = New SolidColorBrush(Color.FromRgb(&H3B, &H44, &H53)),
        .ResizeMode = ResizeMode.NoResize
    }

            Dim stack As New StackPanel With {.Margin = New Thickness(16)}

            ' Tiêu đề
            Dim lblTitle As New TextBlock With {
        .Text = "Chọn bản sao lưu cần khôi phục:",
        .Foreground = Brushes.White,
        .FontSize = 14,
        .FontWeight = FontWeights.SemiBold,
        .Margin = New Thickness(0, 0, 0, 12)
    }
            stack.Children.Add(lblTitle)

            ' Danh sách file backup
            Dim lstBackup As New ListBox With {
        .Height = 200,
        .Background = New SolidColorBrush(Color.FromRgb(&H21, &H28, &H30)),
        .Foreground = Brushes.White,
        .BorderBrush = New SolidColorBrush(Color.FromRgb(&H3A, &H45, &H55)),
        .FontSize = 13
    }

            ' Each item's Tag holds the full path, which is what the restore uses. The visible
            ' text is for display only.
            For Each backupFile In backupFiles
                Dim fi As New FileInfo(backupFile)
                ' The size is in whole kilobytes. For example, 1,536,000 bytes gives 1536000 /
                ' 1024 = 1500, shown as "1,500 KB" or in the current culture's grouping.
                Dim displayText = $"{fi.CreationTime:dd/MM/yyyy HH:mm:ss}  —  {fi.Name}  ({fi.Length / 1024:N0} KB)"
                Dim item As New ListBoxItem With {
            .Content = displayText,
            .Tag = backupFile,
            .Padding = New Thickness(8, 6, 8, 6)
        }
                lstBackup.Items.Add(item)
            Next

            ' Preselects the newest backup, so OK works without an explicit choice.
            lstBackup.SelectedIndex = 0
            stack.Children.Add(lstBackup)

            ' Nút OK và Hủy
            Dim btnPanel As New StackPanel With {
        .Orientation = Orientation.Horizontal,
        .HorizontalAlignment = HorizontalAlignment.Right,
        .Margin = New Thickness(0, 12, 0, 0)
    }

            Dim btnOK As New Button With {
        .Content = "Khôi phục",
        .Width = 120,
        .Height = 32,
        .Foreground = Brushes.White,
        .Background = New SolidColorBrush(Color.FromRgb(&H0, &H78, &HD7)),
        .Cursor = Cursors.Hand,
        .Margin = New Thickness(8, 0, 0, 0)
    }
            ' Setting DialogResult on a window opened with ShowDialog also closes it.
            AddHandler btnOK.Click, Sub(s, ev) dialog.DialogResult = True

            Dim btnCancel As New Button With {
        .Content = "Hủy",
        .Width = 80,
        .Height = 32,
        .Foreground = Brushes.White,
        .Background = New SolidColorBrush(Color.FromRgb(&H21, &H28, &H30)),
        .Cursor = Cursors.Hand,
        .Margin = New Thickness(8, 0, 0, 0)
    }
            AddHandler btnCancel.Click, Sub(s, ev) dialog.DialogResult = False

            btnPanel.Children.Add(btnOK)
            btnPanel.Children.Add(btnCancel)
            stack.Children.Add(btnPanel)

            dialog.Content = stack

            ' Hiển thị dialog
            Dim result = dialog.ShowDialog()

            ' ShowDialog returns a nullable Boolean. Closing the dialog with the window's close
            ' box gives a result other than True, so it is treated like Cancel.
            If result = True Then
                Dim selectedItem = TryCast(lstBackup.SelectedItem, ListBoxItem)
                If selectedItem IsNot Nothing Then
                    ' The restore target is read from Tag, so it does not depend on how the list
                    ' text is formatted.
                    Dim backupFilePath As String = CStr(selectedItem.Tag)

                    ' Xác nhận lại trước khi khôi phục
                    Dim confirmResult = MessageBox.Show(Me,
                        "Bạn có chắc chắn muốn khôi phục bản sao lưu này?" & vbNewLine &
                        "Hệ thống sẽ đóng AutoCAD và ghi đè file hiện tại.",
                        "Xác nhận khôi phục",
                        MessageBoxButton.YesNo,
                        MessageBoxImage.Exclamation)

                    If confirmResult = MessageBoxResult.Yes Then
                        ' Đóng các process cần thiết
                        If Process.GetProcessesByName("acad").Length > 0 Then KillProcessAutoCAD()
                        ' The same process shutdown as the update path runs before files are
                        ' overwritten. Here acad is closed without the extra save reminder.
                        KillProcessSxCAD()

                        ' Cập nhật giao diện
                        btnRestore.IsEnabled = False
                        btnUpdate.IsEnabled = False
                        ClearOutput()
                        AppendOutput($"Đang khôi phục từ: {Path.GetFileName(backupFilePath)}...")
                        Label1.Text = "Đang khôi phục..."

                        ' Thực hiện khôi phục
                        Await _updateManager.RestoreVersionAsync(backupFilePath, Return_App_Path())

                        ' The success captions are set only after RestoreVersionAsync completes
                        ' without throwing. The local version file is not changed here.
                        AppendOutput("Khôi phục thành công!")
                        Label1.Text = "Khôi phục thành công!"
                        Label1.Foreground = New SolidColorBrush(Color.FromRgb(&H32, &HCD, &H32)) ' LimeGreen
                        btnRestore.IsEnabled = True
                        btnUpdate.IsEnabled = True

                        MessageBox.Show(Me, "Đã khôi phục bản sao lưu thành công!", "Thông báo", MessageBoxButton.OK, MessageBoxImage.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Re-enabling both buttons here undoes the disabling done before the restore,
            ' whichever step threw.
            AppendOutput($"Lỗi khôi phục: {ex.Message}")
            Label1.Text = "Khôi phục thất bại."
            Label1.Foreground = New SolidColorBrush(Color.FromRgb(&HFF, 0, 0))
            btnRestore.IsEnabled = True
            btnUpdate.IsEnabled = True
            MessageBox.Show(Me, $"Lỗi khi khôi phục: {ex.Message}", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

End Class
