Imports System.Windows.Threading
Imports Microsoft.Win32

''' <summary>
''' Shows at most one renewal dialog per call. Which steps were already shown is kept through
''' VB's GetSetting/SaveSetting under "sxCAD"/"GiaHanNotify", so it survives restarts until the
''' expiry date changes.
''' </summary>
Public Module GiaHanNotifier

    Private Const APP_SETTING As String = "sxCAD"
    Private Const SETTING_SECTION As String = "GiaHanNotify"

    ''' <summary>
    ''' Kiểm tra số ngày còn lại và hiển thị thông báo gia hạn phù hợp.
    ''' </summary>
    Public Sub KiemTraVaThongNorlazo(ByVal songay As Integer)
        ' Every failure, including one thrown by the dialog, is swallowed so the host program
        ' keeps running.
        Try
            ' Chỉ hiển thị khi còn từ 0 đến 59 ngày
            If songay < 0 OrElse songay >= 60 Then Return

            ' Lấy tên user và ngày hết hạn để tạo flag reset
            Dim tenUser As String = If(Not String.IsNullOrEmpty(Constants.username),
                                       Constants.username, "bạn")
            ' With an empty expiry date the reset check changes nothing, so steps already
            ' shown stay marked.
            Dim ngayHetHan As String = If(Not String.IsNullOrEmpty(Constants.statusThoiHanSuDung),
                                          Constants.statusThoiHanSuDung, "")

            ' Kiểm tra và reset flags nếu gia hạn mới (ngày hết hạn thay đổi)
            KiemTraResetFlags(ngayHetHan)

            ' Xác định loại thông báo theo số ngày
            Dim thongNorlazo As ThongNorlazo = LayThongNorlazo(songay, tenUser)

            ' 0 means every step for this day count is already marked, so there is nothing to
            ' show.
            If thongNorlazo.CapDo = 0 Then Return

            ' Kiểm tra đã hiển thị thông báo này chưa dùng SaveSetting/GetSetting
            Dim flagValue As String = GetSetting(APP_SETTING, SETTING_SECTION, thongNorlazo.SettingKey, "")
            If flagValue = "1" Then Return ' Đã hiển thị, không lặp lại

            ' Đánh dấu đã hiển thị trước khi show (tránh lặp khi crash)
            SaveSetting(APP_SETTING, SETTING_SECTION, thongNorlazo.SettingKey, "1")

            ' Hiển thị dialog
            Dim dialog As New FrmThongNorlazoGiaHan(
                thongNorlazo.TieuDe,
                thongNorlazo.NoiDung,
                thongNorlazo.CtaText,
                thongNorlazo.CapDo,
                songay
            )
            ' Modal: blocks until this dialog, and any renewal window opened from it, is
            ' closed. The flag was saved first, so closing or crashing still counts as shown.
            dialog.ShowDialog()

        Catch ex As Exception
            ' Không để lỗi thông báo làm crash plugin
        End Try
    End Sub

    ''' <summary>
    ''' Xác định thông báo phù hợp theo số ngày còn lại.
    ''' Mỗi mốc chỉ hiển thị 1 lần duy nhất (dùng SaveSetting).
    ''' </summary>
    Private Function LayThongNorlazo(ByVal songay As Integer, ByVal tenUser As String) As ThongNorlazo
        ' Steps are tried from most urgent down, and an already shown step falls through to
        ' the next. Example: a first run at 5 days shows the 7-day step, then later runs show
        ' the 15, 30 and 60 steps, one per run. Ranges: 0–6 days is level 4, 7–14 level 3,
        ' 15–29 level 2, 30–59 level 1.
        Dim tb As New ThongNorlazo

        ' ===== MỐC 4: < 7 ngày – KHẨN CẤP (Đỏ – Tức giận) =====
        If songay < 7 Then
            Dim flagHienThi As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_7", "")
            If flagHienThi <> "1" Then
                tb.CapDo = 4
                tb.SettingKey = "GiaHan_Notify_7"
                tb.TieuDe = "KHẨN CẤP: Bản quyền sắp dừng hoạt động!"
                tb.NoiDung = "Chào " & tenUser & ", chỉ còn " & CStr(songay) & " ngày! Toàn bộ tính năng hỗ trợ thiết kế sẽ dừng lại. Đừng để việc thiết kế bị đình trệ chỉ vì quên gia hạn. Click để tiếp tục sử dụng ngay lập tức!"
                tb.CtaText = "GIA HẠN KHẨN CẤP"
                Return tb
            End If
        End If

        ' ===== MỐC 3: < 15 ngày – Lời nhắc mạnh (Cam) =====
        If songay < 15 Then
            Dim flagHienThi As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_15", "")
            If flagHienThi <> "1" Then
                tb.CapDo = 3
                tb.SettingKey = "GiaHan_Notify_15"
                tb.TieuDe = "Cảnh báo: Thời gian sử dụng sắp hết!"
                tb.NoiDung = "Chào " & tenUser & ", bạn chỉ còn " & CStr(songay) & " ngày sử dụng. Sau thời gian này, các tính năng nâng cao sẽ tạm khóa. Hãy gia hạn ngay để duy trì hiệu suất làm việc tốt nhất cho các dự án hiện tại."
                tb.CtaText = "Gia hạn ngay – Không để gián đoạn"
                Return tb
            End If
        End If

        ' ===== MỐC 2: < 30 ngày – Nhẹ nhàng (Vàng) =====
        If songay < 30 Then
            Dim flagHienThi As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_30", "")
            If flagHienThi <> "1" Then
                tb.CapDo = 2
                tb.SettingKey = "GiaHan_Notify_30"
                tb.TieuDe = "Đừng để công việc bị chậm lại!"
                tb.NoiDung = "Chào " & tenUser & ", chỉ còn chưa đầy " & CStr(songay) & " ngày bản quyền sẽ hết hạn. Việc gia hạn sớm giúp bạn yên tâm tập trung vào các bản vẽ quan trọng mà không lo lỗi truy cập."
                tb.CtaText = "Gia hạn nhanh trong 1 phút"
                Return tb
            End If
        End If

        ' ===== MỐC 1: < 60 ngày – Tinh tế (Xanh) =====
        If songay < 60 Then
            Dim flagHienThi As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_60", "")
            If flagHienThi <> "1" Then
                tb.CapDo = 1
                tb.SettingKey = "GiaHan_Notify_60"
                tb.TieuDe = "Đồng hành cùng dự án của bạn!"
                tb.NoiDung = "Chào " & tenUser & ", gói bản quyền của bạn còn " & CStr(songay) & " ngày nữa là kết thúc. Để đảm bảo các tính năng thiết kế tự động trên sxCAD không bị gián đoạn giữa chừng, bạn có thể gia hạn sớm ngay hôm nay."
                tb.CtaText = "Gia hạn ngay – Giữ mạch công việc"
                Return tb
            End If
        End If

        Return tb
    End Function

    ''' <summary>
    ''' Kiểm tra khi người dùng gia hạn thành công (ngày hết hạn thay đổi)
    ''' thì reset tất cả flags để cho phép hiển thị lại từ đầu.
    ''' </summary>
    Private Sub KiemTraResetFlags(ByVal ngayHetHanHienTai As String)
        ' Errors are ignored. LastExpDate is written last, so an interrupted reset leaves it
        ' unchanged and the next call retries the reset.
        Try
            Dim lastKnownExp As String = GetSetting(APP_SETTING, SETTING_SECTION, "LastExpDate", "")
            ' Plain string comparison: any change in the stored text, even formatting alone,
            ' resets all four steps.
            If lastKnownExp <> ngayHetHanHienTai AndAlso Not String.IsNullOrEmpty(ngayHetHanHienTai) Then
                ' Ngày hết hạn đã thay đổi = gia hạn thành công → reset flags
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_60", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_30", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_15", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_7", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "LastExpDate", ngayHetHanHienTai)
            ElseIf String.IsNullOrEmpty(lastKnownExp) Then
                ' Lần đầu chạy, khởi tạo LastExpDate
                SaveSetting(APP_SETTING, SETTING_SECTION, "LastExpDate", ngayHetHanHienTai)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Cấu trúc dữ liệu thông báo từ LayThongNorlazo.
    ''' </summary>
    Private Structure ThongNorlazo
        ''' <summary>
        ''' As a Structure, an unfilled value has CapDo 0, which callers read as nothing to
        ''' show.
        ''' </summary>
        Public TieuDe As String
        Public NoiDung As String
        Public CtaText As String
        Public CapDo As Integer       ' 1=Xanh, 2=Vàng, 3=Cam, 4=Đỏ
        ''' <summary>
        ''' Must be one of the four keys KiemTraResetFlags clears, or the flag is never reset
        ''' after renewal.
        ''' </summary>
        Public SettingKey As String    ' Key lưu flag trong Registry
    End Structure

End Module
