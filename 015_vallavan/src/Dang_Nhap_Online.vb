' A login form that checks an email and password, hashes the password with AESHelper.MD55 and
' posts it, together with the machine's MAC addresses and PC name, to a login endpoint. The status
' text in response.data decides what happens next. "200" logs the user in. "402" offers a forced
' login on this machine. Any other status triggers a license check, which can still admit a user
' whose license has expired and then opens a renewal window. Every successful path writes the
' credentials to a file, saves the username in settings, sets LoginSuccessed and closes the form;
' links open registration, activation and password reset.
Imports System.IO
Imports System.Net.Mail
Imports System.Security.Cryptography

Public Class Dang_Nhap_Online
    ''' <summary>
    ''' Filled once on Load and sent with every login and force-login request; it stays empty until
    ''' Load has run.
    ''' </summary>
    Private macaddress As String = ""
    ''' <summary>
    ''' Callers can read this after the form closes to see whether one of the three success paths
    ''' ran.
    ''' </summary>
    Public Property LoginSuccessed As Boolean = False
    Private Sub FrmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lấy tất cả địa chỉ MAC
        macaddress = AESHelper.GetAllMacAddresses()

        ' KeyPreview lets the form receive Enter before the focused control does, so
        ' FrmLogin_KeyDown can submit from any field.
        Me.KeyPreview = True

        If My.Settings.username <> "" Then
            Me.txtEmail.Text = My.Settings.username
            ' BeginInvoke queues the focus change to run after Load returns, once the controls are
            ' visible, so a returning user lands on the password box.
            Me.BeginInvoke(New Action(Sub() txtPassword.Focus()))
        End If

    End Sub

    Private Sub lblRegister_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblRegister.LinkClicked
        ' The form stays hidden while registration runs modally. Afterwards the shared ISREGISTER
        ' flag and username decide whether the email box is pre-filled.
        Dim frm As New Dang_ky_online
        Me.Hide()
        frm.ShowDialog(Me)
        Me.Show()
        Me.BringToFront()
        If ISREGISTER Then
            txtEmail.Text = username
            txtPassword.Text = ""
            txtPassword.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Stores "user|hash" as a single line, replacing any earlier content. The folder is created
    ''' first because File.WriteAllText throws when the directory does not exist.
    ''' </summary>
    Private Sub StoreCurrentUserLogin(_currentUser As String, _password As String)
        Dim _str As String = _currentUser & "|" & _password
        If Not Directory.Exists(Path_Store) Then Directory.CreateDirectory(Path_Store)
        File.WriteAllText(Path_File_Store, _str)

    End Sub
    Private Sub FrmLogin_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Passes Nothing for both arguments, which is fine because the click handler uses
            ' neither.
            btn_dang_nhap_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub btn_dang_nhap_Click(sender As Object, e As EventArgs) Handles btn_dang_nhap.Click

        ' Both fields are trimmed, so leading or trailing spaces in the password are dropped
        ' before hashing.
        Dim _email As String = txtEmail.Text.Trim
        Dim _pwd As String = txtPassword.Text.Trim
        If String.IsNullOrEmpty(_email) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ Email", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        If Not IsValidEmailFormat(_email) Then
            MessageBox.Show("Địa chỉ email không hợp lệ", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(_pwd) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ mật khẩu", "Thông báo")
            txtPassword.Focus()
            Exit Sub
        End If

        ' Mã hóa mật khẩu với MD5
        Dim md5Password As String = AESHelper.MD55(_pwd)
        ' Any exception lands in the single Catch below, whether from a request or from calling
        ' ToString on a null data field.
        Try
            Dim response As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/checkLoginApp",
                New With {.username = _email,
                              .password = md5Password,
                              .app_name = APP_NAME,
                              .macaddress = macaddress,
                              .pcName = PCNAME}
            )
            ' The status is compared as text, so a numeric 200 and a string "200" both match. On
            ' this endpoint, message holds the text that is shown to the user.
            If response.data.ToString() = "200" Then
                StoreCurrentUserLogin(_email, md5Password)
                ISLOGINDED = True
                MessageBox.Show(response.message, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
                LoginSuccessed = True
                ' Lưu tên đăng nhập
                My.Settings.username = _email
                My.Settings.Save()
                Me.Close()
            ElseIf response.data.ToString() = "402" Then
                ' Tài khoản đã có người sử dụng máy khác
                Dim dg As DialogResult = MessageBox.Show(response.message, "Thông báo", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                ' If the user answers No, or the force-login reply is not "200", the form stays
                ' open with no further message.
                If dg = DialogResult.Yes Then
                    ' Force login: Đăng nhập mạnh
                    Dim forceResponse As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/forceLogin",
                             New With {.username = _email,
                                       .password = md5Password,
                                       .app_name = APP_NAME,
                                       .macaddress = macaddress,
                                       .pcName = PCNAME}
                     )
                    If forceResponse.data.ToString() = "200" Then
                        StoreCurrentUserLogin(_email, md5Password)
                        ISLOGINDED = True
                        MessageBox.Show(forceResponse.message, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        LoginSuccessed = True
                        ' Lưu tên đăng nhập
                        My.Settings.username = _email
                        My.Settings.Save()
                        Me.Close()
                    End If
                End If
            Else
                ' Kiểm tra trường hợp login thất bại do hết hạn License
                ' Nếu check đúng tài khoản và mật khẩu, đồng thời đúng license đang dùng. Nhưng lại hết hạn thì đồng ý cho login
                Dim _Checked As Boolean = False
                ' This fallback repeats the credentials against a license endpoint. Here the
                ' status code comes back in Message and the license details in Data.
                Dim licenseResponse As LicenseUser = APIHelper.SendPostRequestWithFallback(Of LicenseUser)("/checkEXPByUsername",
                      New With {.username = _email,
                                .password = md5Password,
                                .app_name = APP_NAME}
                  )
                If licenseResponse IsNot Nothing AndAlso licenseResponse.Message = "200" AndAlso licenseResponse.Data IsNot Nothing Then
                    ' A null or empty active value becomes "0". Only a non-"0" status with
                    ' negative songay sets _Checked. For example, active "1" with songay -3 gives
                    ' True, active "1" with songay 5 gives False, and active "0" gives False.
                    Dim _activeStatus As String = If(licenseResponse.Data.active, "0")
                    If String.IsNullOrEmpty(_activeStatus) Then _activeStatus = "0"
                    _Checked = If(_activeStatus <> "0", licenseResponse.Data.songay < 0, False)
                End If
                ' This path sets username but not ISLOGINDED, and it shows the message from the
                ' first login response rather than from the license check.
                If _Checked Then
                    StoreCurrentUserLogin(_email, md5Password)
                    username = _email
                    My.Settings.username = _email
                    My.Settings.Save()
                    LoginSuccessed = True
                    MessageBox.Show(response.message, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The form hides while the renewal window runs modally and closes once that
                    ' window returns.
                    Me.Hide()
                    Dim frm As New FrmGiaHanWPF(username, APP_NAME)
                    frm.ShowDialog()
                    Me.Close()
                Else
                    ' Reached when the credentials are wrong or no expired license applies. The
                    ' form stays open for another attempt.
                    MessageBox.Show(response.message, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Đã xảy ra lỗi khi đăng nhập: " & ex.Message, "Lỗi", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim frm As New Active
        frm.ShowDialog()
    End Sub
   
    ''' <summary>
    ''' Validates the email the same way login does, then asks the server to reset the password. The
    ''' client itself emails the new password it receives.
    ''' </summary>
    Private Sub lblResetPassword_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblResetPassword.LinkClicked
        ' Nếu chưa nhập email thì thông báo
        Dim _email As String = txtEmail.Text.Trim
        If String.IsNullOrEmpty(_email) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ Email", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        If Not IsValidEmailFormat(_email) Then
            MessageBox.Show("Địa chỉ email không hợp lệ", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        Dim dg As DialogResult = MessageBox.Show("Bạn muốn khôi phục mật khẩu?" & System.Environment.NewLine &
                                                 "Mật khẩu mới sẽ gởi qua email: " & _email, "Thông báo", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dg = DialogResult.Yes Then
            Try
                Dim resetPasswordResponse As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/resetPassword",
                        New With {.username = _email,
                                  .app_name = APP_NAME}
                    )
                ' gửi mail cho khách hàng            
                If resetPasswordResponse.message.ToString() = "200" Then
                    Dim _password As String = resetPasswordResponse.data.ToString()
                    Dim _toEmail As String = _email
                    Dim _titleMail As String = "Phần mềm vallaVan gửi bạn thông tin mật khẩu khôi phục"
                    ' The password is placed into HTML as it is, inside a highlighted span.
                    Dim _contentMail As String = "<p> <b><span style='color: red;'>Thông tin đăng nhập vallaVan của bạn!</span></b> </p>" &
                                                                  "<p>- Địa chỉ email: " & _email & "</p>" &
                                                                  "<p>- Mật khẩu mới: <span style='font-weight: bold; color: red; font-size: 18px;'>" & _password & "</span></p>" &
                                                                  "<p><i>Ghi chú: Khi login vào VALLAVAN, bạn cần thay đổi mật khẩu mới để đảm bảo an toàn bảo mật</i></p>"

                    ' SendEmail's Boolean result chooses between the success notice and the
                    ' message saying the password was reset but the email could not be sent.
                    Dim send As Boolean = SendEmail(SENDER_EMAIL, SENDER_PASSWORD, _toEmail, _titleMail, _contentMail)
                    If send Then
                        ' Gửi mail thành công
                        Dim _msg As String = "Mật khẩu mới đã được gởi qua email của bạn." & vbCrLf & "--------------------------------------" & vbCrLf & "CHÚ Ý: KIỂM TRA TRONG SPAM HOẶC THƯ RÁC!"
                        MsgBox(_msg, MsgBoxStyle.Information, "Thông báo!")
                    Else
                        MessageBox.Show("Mật khẩu đã được khôi phục nhưng không thể gởi email. Vui lòng thử lại.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    ' When the reset fails, data carries the server's explanation and is shown as
                    ' an error.
                    MessageBox.Show(CStr(resetPasswordResponse.data), "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                ' Any exception shows this connection message, including one thrown while sending
                ' the email or while reading a null response.
                MessageBox.Show("Không thể kết nối đến máy chủ. Vui lòng kiểm tra kết nối Internet và thử lại.", "Lỗi kết nối", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End If

    End Sub

  
End Class
