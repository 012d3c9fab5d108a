' Drives the license screen: it decides whether the program may run by trying the USB or HDD
' checks of VallavanGuardWrapper first, then an online account check against a remote API, and
' shows the outcome in txt_thong_tin_ban_quyen. Login state lives in the file at
' Constants.Path_File_Store as "username|token". Results are shared through Constants fields such
' as username, statusThoiHanSuDung and SoNgayConLai. checkLogin and checkLoginN turn server
' replies into codes 0 to 4, which Kiem_Tra_Ban_Quyen99 and Kiem_Tra_Ban_Quyen999 reduce to a yes
' or no, while the button handlers open dialogs and call Active_main_Load again to refresh the
' displayed status.
Imports System.IO
Imports System.Net.Http
Imports System.ComponentModel
Imports System.Console
Imports Newtonsoft.Json

Public Class Active_main
    ''' <summary>
    ''' Per-instance cache of the machine's MAC string. The load handler and the register checks
    ''' fill it, and the login checks reuse it when it is not empty.
    ''' </summary>
    Private macaddress As String = ""
    Private Function checkHasRegister() As Boolean
        macaddress = AESHelper.GetAllMacAddresses()
        ' Sends the whole MAC string with "|" as the delimiter field, so the server can split it
        ' into separate addresses.
        Dim responseData = APIHelper.SendPostRequestWithFallback(Of ResponseCheckMac)("/checkDeviceRegisterDemo", New With {.inputString = macaddress, .delimiterChar = "|", .app_name = Constants.APP_NAME})

        ' The device counts as registered whenever the reply carries any data object; the content
        ' of that data is not inspected.
        If responseData.data IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    '''0 Chưa đăng nhập
    '''1 Hết hạn sử dụng
    '''2 Đăng nhập ở máy khác không thể tiếp tục
    '''3 Bạn bị khóa tài khoản
    '''4 Đăng nhập ở máy hợp lệ
    ''' </summary>
    Public Function checkLogin() As Integer
        ' A missing login file means nobody is logged in, so the result is 0 without any network
        ' call.
        Dim logoutExistsSYS As Boolean = File.Exists(Constants.Path_File_Store)
        If logoutExistsSYS = False Then
            Return 0
        Else
            If logoutExistsSYS Then
                Dim logongSaveSYS As String = File.ReadAllText(Constants.Path_File_Store)
                ' The file is expected to hold "username|token". A file without "|" makes parts(1)
                ' throw; Kiem_Tra_Ban_Quyen99 catches that and returns False.
                Dim parts As String() = logongSaveSYS.Trim().Split("|")

                Dim usernameSaveSYS As String = parts(0)
                Dim tokenSaveSys As String = parts(1)
                Constants.username = usernameSaveSYS
                ' The saved token is sent in the password field, so a password changed elsewhere
                ' makes this call fail and leads to the message in the final Else branch.
                Dim responseLoginData = APIHelper.SendPostRequestWithFallback(Of LicenseUser)("/checkEXPByUsername", New With {.username = Constants.username, .password = tokenSaveSys, .app_name = Constants.APP_NAME})
                If responseLoginData.Message = "200" Then
                    Dim userDataLogin = responseLoginData.Data
                    Dim session As String = userDataLogin.active.ToString()
                    If String.IsNullOrEmpty(session) Then
                        ' An empty active value is treated as zero, which makes the account count
                        ' as locked below.
                        session = 0
                    End If
                    ' Kiểm tra xem giá trị session có lớn hơn 0 hay không
                    Dim isAuthorized As Boolean = CDbl(session) > 0
                    If isAuthorized = False Then
                        Return 3 'Bị khóa tài khoản
                    End If
                    Constants.statusThoiHanSuDung = Convert.ToDateTime(userDataLogin.date_expired)
                    ' songay is the number of days left. A negative value such as -2 takes the
                    ' expired branch; a value of 0 still counts as valid.
                    Dim soNgay As Integer = Convert.ToInt32(userDataLogin.songay)
                    Constants.SoNgayConLai = soNgay
                    If soNgay < 0 Then
                        MessageBox.Show("Tài khoản của bạn đã hết hạn sử dụng vào ngày:" & userDataLogin.date_expired, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Hết hạn sử dụng
                        Dim frmGiaHan As New FrmGiaHanWPF(Constants.username, Constants.APP_NAME)
                        frmGiaHan.ShowDialog()
                        ' After the renewal dialog closes, the screen is reloaded to show any new
                        ' date, but the method still returns 1 for this check.
                        Active_main_Load(Nothing, Nothing)
                        Return 1
                    End If

                    ' When the session endpoint does not answer "200", the method returns 4 below
                    ' without the per-machine check.
                    Dim umResponseDatas = APIHelper.SendPostRequestWithFallback(Of UserSessioned)("/checkAccLogined", New With {.username = Constants.username, .app_name = Constants.APP_NAME})
                    If umResponseDatas.Message = "200" Then
                        ' Fills the MAC string only if no earlier call on this instance has set
                        ' it.
                        If macaddress = "" Then
                            macaddress = AESHelper.GetAllMacAddresses()
                        End If
                        ' Returns 4 only when the server confirms the account is logged in on this
                        ' machine's MAC; any other reply gives 2.
                        Dim responseLoginCurrentPCData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/checkAccLoginCurrentPC", New With {.username = Constants.username, .macaddress = macaddress, .app_name = Constants.APP_NAME})
                        If responseLoginCurrentPCData.message = "200" Then
                            Return 4 'Đăng nhập máy hợp lệ>>cho dùng
                        Else
                            Return 2 'đăng nhập máy khác
                        End If
                    Else
                        Return 4
                    End If
                Else
                    ' Reached when the stored token is rejected; after the message the method
                    ' falls through to return 0.
                    Dim messageAccPWD As String = "Tài khoản của bạn đã được thay đổi mật khẩu trước đó, vui lòng đăng nhập lại" & vbCrLf + "--------------------------------------" & vbCrLf + "CHÚ Ý: KIỂM TRA TRONG SPAM HOẶC THƯ RÁC!"
                    MsgBox(messageAccPWD, MsgBoxStyle.Information, "Thông báo!")

                End If
            End If
            Return 0
        End If

    End Function

    Private Sub btn_nhap_ma_Click(sender As Object, e As EventArgs) Handles btn_nhap_ma.Click
        ' Opens the activation form modally; the status text is not refreshed afterwards.
        Dim frmActive As New Active()
        frmActive.ShowDialog()
    End Sub

    Private Sub btn_dang_ky_Click(sender As Object, e As EventArgs) Handles btn_dang_ky.Click
        ' Registration needs the server, so it is blocked when CheckInternetConnection fails.
        If MyHelpers.CheckInternetConnection() Then
            Dim registerForm As New Dang_ky_online()
            registerForm.ShowDialog()
            ' The status text is reloaded only after a successful registration.
            If registerForm.isRegisterSuccessed = True Then
                Active_main_Load(Nothing, Nothing)
            End If
        Else
            MsgBox("Để dùng thử sxCAD yêu cầu phải có kết nối Internet.", MsgBoxStyle.Exclamation, "Thông báo!")
        End If
    End Sub

    Private Sub btn_dang_nhap_Click(sender As Object, e As EventArgs) Handles btn_dang_nhap.Click
        If MyHelpers.CheckInternetConnection() Then
            Dim frmLogin As New Dang_Nhap_Online()
            frmLogin.ShowDialog()
            If frmLogin.LoginSuccessed = True Then
                Active_main_Load(Nothing, Nothing)
            End If
        Else
            MsgBox("Để dùng thử sxCAD yêu cầu phải có kết nối Internet.", MsgBoxStyle.Exclamation, "Thông báo!")
        End If
    End Sub

    Private Sub btn_dang_xuat_Click(sender As Object, e As EventArgs) Handles btn_dang_xuat.Click
        ' With no known user, a login is offered first. If that login is cancelled, the renewal
        ' form below still opens with whatever Constants.username holds.
        If String.IsNullOrEmpty(Constants.username) Then
            If MyHelpers.CheckInternetConnection() Then
                Dim frmLogin As New Dang_Nhap_Online()
                frmLogin.ShowDialog()
                If frmLogin.LoginSuccessed = True Then
                    Active_main_Load(Nothing, Nothing)
                End If
            Else
                MsgBox("Yêu cầu phải có kết nối Internet.", MsgBoxStyle.Exclamation, "Thông báo!")
                Return
            End If
        End If

        Dim frmGiaHan As New FrmGiaHanWPF(Constants.username, Constants.APP_NAME)
        frmGiaHan.ShowDialog()
        ' Reloads so a renewed expiry date shows at once.
        Active_main_Load(Nothing, Nothing)
    End Sub

    Private Sub Active_main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs before the login file path is checked.
        Setup_sxcad_new.GetPathSupport()
        macaddress = AESHelper.GetAllMacAddresses()
        Dim logoutExistsSYS As Boolean = File.Exists(Constants.Path_File_Store)
        If logoutExistsSYS Then
            Dim logongSaveSYS As String = File.ReadAllText(Constants.Path_File_Store)
            Dim parts As String() = logongSaveSYS.Trim().Split("|")

            Dim usernameSaveSYS As String = parts(0)
            Constants.username = usernameSaveSYS

            ' Asks the server for the expiry data of the stored user; when Data is Nothing the
            ' status label is left as it was.
            Dim responseData = APIHelper.SendPostRequestWithFallback(Of LicenseUser)("/getEXPDate", New With {.username = Constants.username, .app_name = Constants.APP_NAME})
            If responseData.Data IsNot Nothing Then
                ' Kept as day/month/year text for the status label.
                Constants.statusThoiHanSuDung = Convert.ToDateTime(responseData.Data.date_expired).ToString("dd/MM/yyyy")
                Dim strActive As String = responseData.Data.active.ToString()
                ' Only "1" counts as activated; any other value is shown as locked.
                If strActive = "1" Then
                    strActive = "Kích hoạt"
                Else
                    strActive = "Đang khóa"
                End If

                Dim soNgay As Integer = Convert.ToInt32(responseData.Data.songay)
                If soNgay < 0 Then
                    strActive = "Đã hết hạn sử dụng"
                End If
                ' The remaining days replace the status only when the account is activated and not
                ' expired. For example, active "1" with songay 12 shows "Còn lại 12 ngày sử
                ' dụng.", while active "0" with songay 5 keeps the locked text.
                If soNgay >= 0 And strActive = "Kích hoạt" Then
                    strActive = "Còn lại " & Convert.ToInt32(responseData.Data.songay) & " ngày sử dụng."
                End If

                ' Hardware licenses win over the account: USB is tried first, then HDD, and only
                ' then the online check.
                If VallavanGuardWrapper.KiemTraUSB() Then
                    txt_thong_tin_ban_quyen.Text = "Bạn đang sử dụng bản quyền khóa USB phần mềm sxCAD chính hãng!"
                Else
                    If VallavanGuardWrapper.KiemTraHDD() Then
                        txt_thong_tin_ban_quyen.Text = "Bạn đang sử dụng bản quyền phần mềm sxCAD chính hãng!"
                    Else
                        ' Confirms that the stored account is logged in on this machine's MAC.
                        Dim umResponseDatas = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/checkAccLoginCurrentPC", New With {.username = Constants.username, .macaddress = macaddress, .app_name = Constants.APP_NAME})
                        If umResponseDatas.message = "200" Then
                            txt_thong_tin_ban_quyen.Text = "Bạn đang sử dụng bản quyền tài khoản online:" & Environment.NewLine & "- Tên tài khoản: " & Constants.username & Environment.NewLine & "- Thời gian sử dụng đến: " & Constants.statusThoiHanSuDung & vbCrLf & "- Tình trạng: " & strActive
                        Else
                            If logoutExistsSYS Then
                                ' Removing the login file makes later calls to checkLogin return
                                ' 0, so the user has to log in again.
                                File.Delete(Constants.Path_File_Store)
                            End If

                            txt_thong_tin_ban_quyen.Text = "Click vào ĐĂNG KÝ MỚI phía dưới để đăng ký sử dụng đầy đủ tính năng"
                        End If
                    End If
                End If
            End If
        Else
            ' Without a login file, only the hardware checks can grant a license.
            If VallavanGuardWrapper.KiemTraUSB() Then
                txt_thong_tin_ban_quyen.Text = "Bạn đang sử dụng bản quyền khóa USB phần mềm sxCAD chính hãng!"
            Else
                If VallavanGuardWrapper.KiemTraHDD() Then
                    txt_thong_tin_ban_quyen.Text = "Bạn đang sử dụng bản quyền phần mềm sxCAD chính hãng!"
                Else
                    txt_thong_tin_ban_quyen.Text = "Click ĐĂNG KÝ MỚI (chưa có tài khoản) / ĐĂNG NHẬP (đã có tài khoản)"
                End If
            End If
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The check runs on a new form instance, so its macaddress field starts empty; shared
        ' results still go through Constants.
        Dim fActive As New Active_main
        If fActive.Kiem_Tra_Ban_Quyen99() = False Then
            Dim frmLogin As New Dang_Nhap_Online()
            ' The login form is shown modeless, so this handler returns at once.
            frmLogin.Show()
        Else

        End If
    End Sub

    ''' <summary>
    ''' Returns True at once for a USB or HDD license. Otherwise it needs a registered device, when
    ''' the Path_Store folder is missing, and a checkLogin result of 4.
    ''' </summary>
    Public Function Kiem_Tra_Ban_Quyen99() As Boolean
        If VallavanGuardWrapper.KiemTraUSB() OrElse VallavanGuardWrapper.KiemTraHDD() Then
            ' The renewal notice is shown only when days remain, and only from a value that an
            ' earlier checkLogin call set.
            If Constants.SoNgayConLai > 0 Then
                GiaHanNotifier.KiemTraVaThongNorlazo(Constants.SoNgayConLai)
            End If
            Return True
        Else
            Try
                Dim dirExists As Boolean = Directory.Exists(Constants.Path_Store)

                ' A missing Path_Store folder means the device must already be known to the server
                ' before the login check runs.
                If Not dirExists Then
                    If checkHasRegister() = False Then
                        Return False
                    End If
                End If

                ' This can show dialogs, including the renewal form on expiry, before it returns.
                Dim checkLoginResult As Integer = checkLogin()
                If checkLoginResult = 4 Then
                    ' A valid online login rewrites the offline cache for this user and HDD
                    ' serial.
                    OfflineCache.SaveCache(Constants.username, MyHelpers.HDD_SERIAL, 0)   ' online >> tạo/ghi đè token
                    GiaHanNotifier.KiemTraVaThongNorlazo(Constants.SoNgayConLai)
                    Return True
                ElseIf checkLoginResult = 0 Then
                    ' Chưa đăng nhập
                    Return False
                ElseIf checkLoginResult = 3 Then
                    ' Bị khóa tài khoản
                    Return False
                ElseIf checkLoginResult = 1 Then
                    ' On expiry the offline cache is cleared, so it cannot grant access later.
                    OfflineCache.ClearCache()
                    ' Hết hạn sử dung
                    Return False
                ElseIf checkLoginResult = 2 Then
                    ' Đang đăng nhập máy khác
                    Return False
                End If
            Catch ex As Exception
                ' Any exception, including a malformed login file or a failed conversion in
                ' checkLogin, denies the license.
                Return False
            End Try
            Return False
        End If
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If MyHelpers.CheckInternetConnection() Then
            Dim frmChangePass As New Doi_Mat_Khau()
            frmChangePass.ShowDialog()
        Else
            MsgBox("Để dùng thử sxCAD yêu cầu phải có kết nối Internet.", MsgBoxStyle.Exclamation, "Thông báo!")
        End If
    End Sub

    Private Sub btn_Quen_mat_Khau_Click(sender As Object, e As EventArgs) Handles btn_Quen_mat_Khau.Click
        Dim quenmk As New Lay_Lai_mat_khau()
        quenmk.ShowDialog()
    End Sub
    Public Function Kiem_Tra_Ban_Quyen999() As Boolean
        ' The token is cleared first so a failed check never leaves an earlier token behind.
        Constants.RuntimeVerificationToken = "" ' Reset mỗi lần kiểm tra

        Dim dirExists As Boolean = Directory.Exists(Constants.Path_Store)

        ' A token from the online or offline license path ends the check at once; the registration
        ' and login checks run only when it is empty.
        Dim token = GetLicenseTokenN()  ' online hoặc offline đã giải mã
        If Not String.IsNullOrEmpty(token) Then
            Constants.RuntimeVerificationToken = token
            Return True
        End If


        ' dirExists was read before the token check but is used only on this fallback path.
        If Not dirExists Then
            If checkHasRegisterN() = False Then
                Return False
            End If
        End If

        Dim checkLoginResult As Integer = checkLoginN()
        If checkLoginResult = 4 Then
            Try
                ' Builds the session token from username, HDD serial and a fixed marker; an
                ' encryption error denies the license.
                Dim token1 = MyHelpers.AES_Encrypt(Constants.username & "|" & MyHelpers.HDD_SERIAL & "|SESSION_VALID", "YOUR_AES_KEY_HERE")
                Constants.RuntimeVerificationToken = token1
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If

    End Function
    Private Function checkHasRegisterN() As Boolean
        macaddress = AESHelper.GetAllMacAddresses()
        Dim responseData = APIHelper.SendPostRequestWithFallback(Of ResponseCheckMac)("/checkDeviceRegisterDemo", New With {.inputString = macaddress, .delimiterChar = "|", .app_name = Constants.APP_NAME})

        If responseData.data IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Same steps as checkLogin, except that on expiry it only shows a message, without the renewal
    ''' dialog or reload, and it does not update Constants.SoNgayConLai.
    ''' </summary>
    Public Function checkLoginN() As Integer
        Dim logoutExistsSYS As Boolean = File.Exists(Constants.Path_File_Store)
        If logoutExistsSYS = False Then
            Return 0
        Else
            If logoutExistsSYS Then
                Dim logongSaveSYS As String = File.ReadAllText(Constants.Path_File_Store)
                Dim parts As String() = logongSaveSYS.Trim().Split("|")

                Dim usernameSaveSYS As String = parts(0)
                Dim tokenSaveSys As String = parts(1)
                Constants.username = usernameSaveSYS
                ' The stored token goes in the password field; a rejected token leads to the
                ' message below and a result of 0.
                Dim responseLoginData = APIHelper.SendPostRequestWithFallback(Of LicenseUser)("/checkEXPByUsername", New With {.username = Constants.username, .password = tokenSaveSys, .app_name = Constants.APP_NAME})
                If responseLoginData.Message = "200" Then
                    Dim userDataLogin = responseLoginData.Data
                    Dim session As String = userDataLogin.active.ToString()
                    If String.IsNullOrEmpty(session) Then
                        session = 0
                    End If
                    ' Kiểm tra xem giá trị session có lớn hơn 0 hay không
                    Dim isAuthorized As Boolean = CDbl(session) > 0
                    If isAuthorized = False Then
                        Return 3 'Bị khóa tài khoản
                    End If
                    Constants.statusThoiHanSuDung = Convert.ToDateTime(userDataLogin.date_expired)
                    Dim soNgay As Integer = Convert.ToInt32(userDataLogin.songay)

                    If soNgay < 0 Then
                        MessageBox.Show("Tài khoản của bạn đã hết hạn sử dụng vào ngày:" & userDataLogin.date_expired, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Hết hạn sử dụng
                        Return 1
                    End If

                    Dim umResponseDatas = APIHelper.SendPostRequestWithFallback(Of UserSessioned)("/checkAccLogined", New With {.username = Constants.username, .app_name = Constants.APP_NAME})
                    If umResponseDatas.Message = "200" Then
                        If macaddress = "" Then
                            macaddress = AESHelper.GetAllMacAddresses()
                        End If
                        ' Only a "200" reply for this machine's MAC gives 4; any other reply gives
                        ' 2.
                        Dim responseLoginCurrentPCData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/checkAccLoginCurrentPC", New With {.username = Constants.username, .macaddress = macaddress, .app_name = Constants.APP_NAME})
                        If responseLoginCurrentPCData.message = "200" Then
                            Return 4 'Đăng nhập máy hợp lệ>>cho dùng
                        Else
                            Return 2 'đăng nhập máy khác
                        End If
                    Else
                        ' As in checkLogin, a non-"200" reply from the session endpoint skips the
                        ' machine check and allows use.
                        Return 4
                    End If
                Else
                    Dim messageAccPWD As String = "Tài khoản của bạn đã được thay đổi mật khẩu trước đó, vui lòng đăng nhập lại" & vbCrLf + "--------------------------------------" & vbCrLf + "CHÚ Ý: KIỂM TRA TRONG SPAM HOẶC THƯ RÁC!"
                    MsgBox(messageAccPWD, MsgBoxStyle.Information, "Thông báo!")
                End If
            End If
            Return 0
        End If

    End Function
    Public Function GetLicenseTokenN() As String
        ' An invalid result is reduced to an empty string, which Kiem_Tra_Ban_Quyen999 treats as
        ' no token.
        Dim result = CheckLicenseOnlineAndOfflineN()
        If result.IsValid Then
            Return result.Token
        Else
            Return ""
        End If
    End Function
    Public Function CheckLicenseOnlineAndOfflineN() As LicenseResult
        Dim result As New LicenseResult()

        Try
            ' The network state picks the path: without a connection only the registry copy is
            ' used.
            If Not MyHelpers.CheckInternetConnection() Then
                ' OFFLINE MODE
                Dim localEncrypted = RegistryManager.ReadKey()
                If localEncrypted Is Nothing Then
                    result.IsValid = False
                    result.Message = "Không tìm thấy thông tin bản quyền trong offline."
                    Return result
                End If

                ' The registry value is decrypted, then read with the XML deserializer into an
                ' ItemLicense.
                Dim decryptedJson = MyHelpers.AES_Decrypt(localEncrypted, "YOUR_AES_KEY_HERE")

                Dim offlineLicense = mdl_new_open_save.DeserializeXmlStringToObject(Of ItemLicense)(decryptedJson)
                Dim storedHDD As String = offlineLicense.HDD

                ' The offline license holds only if its stored HDD serial matches the current
                ' machine's serial.
                If MyHelpers.CompareTwoHDDSerial(storedHDD, MyHelpers.HDD_SERIAL) Then
                    result.IsValid = True
                    result.Message = "Bản quyền hợp lệ (Offline)."
                    result.LicenseData = offlineLicense
                    ' The offline token ends in "|VALID" and the online one in "|VALID_ONLINE", so
                    ' the two paths produce different tokens.
                    result.Token = MyHelpers.AES_Encrypt(MyHelpers.HDD_SERIAL & "|VALID", "YOUR_AES_KEY_HERE")
                Else
                    result.IsValid = False
                    result.Message = "Thông tin phần cứng không khớp."
                End If
                Return result
            End If

            ' ONLINE MODE
            Dim licenseStatus = APIHelper.SendPostRequestWithFallback(Of LicenseStatus)("/checkLicenseFromServer", New With {MyHelpers.HDD_SERIAL})
            If licenseStatus.Message = "200" Then
                ' Lưu vào registry nếu chưa có
                Dim existing = RegistryManager.ReadKey()
                ' The registry copy is written only when none exists, so a later server license
                ' does not replace a stored one.
                If existing Is Nothing Then
                    Dim localData = mdl_new_open_save.SerializeObjectToXmlString(licenseStatus.License)
                    Dim localEncrypted = MyHelpers.AES_Encrypt(localData, "YOUR_AES_KEY_HERE")
                    RegistryManager.WriteKey(localEncrypted)
                End If

                result.IsValid = True
                result.Message = "Bản quyền hợp lệ (Online)."
                result.LicenseData = licenseStatus.License
                result.Token = MyHelpers.AES_Encrypt(MyHelpers.HDD_SERIAL & "|VALID_ONLINE", "YOUR_AES_KEY_HERE")
            Else
                result.IsValid = False
                result.Message = "Không tìm thấy bản quyền trên server."
            End If

            Return result
        Catch ex As Exception
            result.IsValid = False
            result.Message = "Lỗi kiểm tra bản quyền: " & ex.Message
            Return result
        End Try
    End Function

    Private Sub bGiaHanBanQuyen_Click(sender As Object, e As EventArgs) Handles bGiaHanBanQuyen.Click
        If String.IsNullOrEmpty(Constants.username) Then
            If MyHelpers.CheckInternetConnection() Then
                Dim frmLogin As New Dang_Nhap_Online()
                frmLogin.ShowDialog()
                If frmLogin.LoginSuccessed = True Then
                    Active_main_Load(Nothing, Nothing)
                End If
            Else
                MsgBox("Yêu cầu phải có kết nối Internet.", MsgBoxStyle.Exclamation, "Thông báo!")
                Return
            End If
        End If
        ' Opens the renewal form and then reloads the status, just like btn_dang_xuat_Click.
        Dim frmGiaHan As New FrmGiaHanWPF(Constants.username, Constants.APP_NAME)
        frmGiaHan.ShowDialog()

        Active_main_Load(Nothing, Nothing)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click


        ' Only Nothing counts as logged out here; an empty username goes on to the confirmation
        ' prompt.
        If Constants.username Is Nothing Then
            MessageBox.Show("Bạn chưa đăng nhập.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' The answer is asked for first, but the login file is read below whatever the answer
            ' is.
            Dim seconfirmDialog As DialogResult = MessageBox.Show("Bạn muốn đăng xuất tài khoản ?", "Thông báo", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            Dim logoutExists As Boolean = File.Exists(Constants.Path_File_Store)


            If logoutExists Then
                Dim logongSave As String = File.ReadAllText(Constants.Path_File_Store)
                Dim parts As String() = logongSave.Trim().Split("|")

                Dim usernameSave As String = parts(0)
                Dim tokenSave As String = parts(1)
                ' The username from the file replaces the one in Constants before the session is
                ' ended.
                Constants.username = usernameSave
            End If

            If seconfirmDialog = DialogResult.Yes Then
                Dim responseData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/updateSession", New With {.username = Constants.username, .app_name = Constants.APP_NAME})
                ' The local login file is deleted and the form closed only when the server reply
                ' data reads "200".
                If responseData.data.ToString() = "200" Then
                    If logoutExists Then
                        File.Delete(Constants.Path_File_Store)
                    End If
                    Me.Close()
                Else
                    MessageBox.Show("Đăng xuất không thành công.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End If

    End Sub
End Class
