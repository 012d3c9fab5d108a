Imports System.Windows

''' <summary>
''' Flags live in per-user settings under sxCAD/GiaHanNotify. A value of "1" means shown, and
''' anything else means not yet shown.
''' </summary>
Public Module GiaHanNotifier

    ' ── Registry key prefix cho tracking đã thông báo ──
    Private Const APP_SETTING As String = "sxCAD"
    Private Const SETTING_SECTION As String = "GiaHanNotify"

    ''' <summary>
    ''' Gọi sau khi LoadInfo + CheckThoiHanSuDung hoàn thành.
    ''' Tự xác định xem nên hiện thông báo nào, mỗi mốc chỉ thông báo một lần.
    ''' </summary>
    Public Sub KiemTraVaThongNorlazo(songay As Integer)
        ' Only 0 to 59 days qualify. Negative values and 60 or more show nothing. Any exception
        ' ends the call silently and never reaches the caller.
        Try
            ' Chỉ thông báo khi sắp hết hạn (từ 0 đến dưới 60 ngày)
            If songay < 0 OrElse songay >= 60 Then Exit Sub

            Dim tenUser As String = If(Not String.IsNullOrEmpty(Constants.username), Constants.username, "bạn")
            Dim expDate As String = If(Not String.IsNullOrEmpty(Constants.statusThoiHanSuDung), Constants.statusThoiHanSuDung, "")

            ' Reset tất cả flags khi gia hạn mới (expDate thay đổi)
            KiemTraResetFlags(expDate)

            ' Flags must be reset before the tier is picked. Otherwise a renewed licence would
            ' stay suppressed by flags left from the old expiry.
            Dim tb As ThongNorlazo = LayThongNorlazo(songay, tenUser)
            If tb.CapDo = 0 Then Exit Sub

            ' Kiểm tra đã thông báo chưa
            Dim daThongNorlazo As String = GetSetting(APP_SETTING, SETTING_SECTION, tb.SettingKey, "")
            If daThongNorlazo = "1" Then Exit Sub

            ' Đánh dấu đã thông báo
            SaveSetting(APP_SETTING, SETTING_SECTION, tb.SettingKey, "1")

            ' Hiện popup
            Dim popup As New FrmThongNorlazoGiaHan(tb.TieuDe, tb.NoiDung, tb.CtaText, tb.CapDo, songay)
            ' The flag is saved before this point, so a popup that fails to open still counts as
            ' shown and will not return for this tier.
            popup.ShowDialog()

        Catch ex As Exception
            ' Silent fail
        End Try
    End Sub

    ' ── Struct thông báo ──
    Private Structure ThongNorlazo
        Public TieuDe As String
        Public NoiDung As String
        Public CtaText As String
        Public CapDo As Integer   ' 0=không hiện, 1=info, 2=warn, 3=urgent, 4=critical
        Public SettingKey As String
    End Structure

    ' ── Tạo thông báo theo mốc thời gian ──
    Private Function LayThongNorlazo(songay As Integer, tenUser As String) As ThongNorlazo
        ' Tiers are checked most urgent first. A tier already flagged falls through to the next
        ' milder unflagged one. For example, at 5 days with GiaHan_Notify_7 already set, the
        ' 15-day notice is returned. Each key is named after the upper bound of its tier.
        Dim tb As New ThongNorlazo

        ' Mốc 7 ngày – Critical
        If songay < 7 Then
            Dim daDa7 As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_7", "")
            If daDa7 <> "1" Then
                tb.CapDo = 4
                tb.SettingKey = "GiaHan_Notify_7"
                tb.TieuDe = "KHẨN CẤP: Bản quyền sắp dừng hoạt động!"
                tb.NoiDung = $"Chào {tenUser}, chỉ còn {songay} ngày! Toàn bộ tính năng hỗ trợ thiết kế sẽ dừng lại. " &
                             "Đừng để việc thiết kế bị đình trệ chỉ vì quên gia hạn. " &
                             "Click để tiếp tục sử dụng ngay lập tức!"
                tb.CtaText = "GIA HẠN KHẨN CẤP"

                Return tb
            End If
        End If

        ' Mốc 15 ngày – Urgent
        If songay < 15 Then
            Dim daDa15 As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_15", "")
            If daDa15 <> "1" Then
                tb.CapDo = 3
                tb.SettingKey = "GiaHan_Notify_15"
                tb.TieuDe = "Cảnh báo: Thời gian sử dụng sắp hết!"
                tb.NoiDung = $"Chào {tenUser}, bạn chỉ còn {songay} ngày sử dụng. " &
                             "Sau thời gian này, các tính năng nâng cao sẽ tạm khóa. " &
                             "Hãy gia hạn ngay để duy trì hiệu suất làm việc tốt nhất cho các dự án hiện tại."
                tb.CtaText = "Gia hạn ngay – Không để gián đoạn"

                Return tb
            End If
        End If

        ' Mốc 30 ngày – Warn
        If songay < 30 Then
            Dim daDa30 As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_30", "")
            If daDa30 <> "1" Then
                tb.CapDo = 2
                tb.SettingKey = "GiaHan_Notify_30"
                tb.TieuDe = "Đừng để công việc bị chậm lại!"
                tb.NoiDung = $"Chào {tenUser}, chỉ còn chưa đầy {songay} ngày bản quyền sẽ hết hạn. " &
                             "Việc gia hạn sớm giúp bạn yên tâm tập trung vào các bản vẽ quan trọng mà không lo lỗi truy cập."
                tb.CtaText = "Gia hạn nhanh trong 1 phút"

                Return tb
            End If
        End If

        ' Mốc 60 ngày – Info (nhẹ nhàng đề xuất)
        If songay < 60 Then
            Dim daDa60 As String = GetSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_60", "")
            If daDa60 <> "1" Then
                tb.CapDo = 1
                tb.SettingKey = "GiaHan_Notify_60"
                tb.TieuDe = "Đồng hành cùng dự án của bạn!"
                tb.NoiDung = $"Chào {tenUser}, gói bản quyền của bạn còn {songay} ngày nữa là kết thúc. " &
                             "Để đảm bảo các tính năng thiết kế tự động trên sxCAD không bị gián đoạn giữa chừng, " &
                             "bạn có thể gia hạn sớm ngay hôm nay."
                tb.CtaText = "Gia hạn ngay – Giữ mạch công việc"

                Return tb
            End If
        End If

        ' Reached when every tier covering songay is already flagged. CapDo stays 0, and the
        ' caller shows nothing.
        Return tb
    End Function

    ''' <summary>
    ''' Khi gia hạn mới thành công, hạn sử dụng thay đổi → xóa flag cũ.
    ''' </summary>
    Private Sub KiemTraResetFlags(ngayHetHanHienTai As String)
        Try
            Dim soLuuNgay As String = GetSetting(APP_SETTING, SETTING_SECTION, "LastExpDate", "")
            ' Any textual change in a non-empty expiry string counts as a renewal and clears all
            ' four flags. An empty expiry never clears them.
            If soLuuNgay <> ngayHetHanHienTai AndAlso Not String.IsNullOrEmpty(ngayHetHanHienTai) Then
                ' Ngày hết hạn thay đổi → đã gia hạn mới, reset flags
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_60", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_30", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_15", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "GiaHan_Notify_7", "")
                SaveSetting(APP_SETTING, SETTING_SECTION, "LastExpDate", ngayHetHanHienTai)
            ElseIf String.IsNullOrEmpty(soLuuNgay) Then
                SaveSetting(APP_SETTING, SETTING_SECTION, "LastExpDate", ngayHetHanHienTai)
            End If
        Catch
            ' Silent
        End Try
    End Sub

End Module
