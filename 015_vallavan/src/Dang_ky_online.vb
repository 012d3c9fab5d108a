' Runs an online account registration form: on load it reads machine identifiers, and the register
' button checks the input and then makes a series of server calls. The click handler checks the
' fields in a fixed order, asks the server whether the email already exists, and for the trial
' type asks whether this device has already registered. It then calls RegisterAccount, which
' hashes the password, posts the account and on success saves the login to a local file and sets
' shared flags. Afterwards the handler creates a session, emails the account details and posts to
' a webhook.
Imports System.IO
Imports System.Management
Imports System.Net
Imports Newtonsoft.Json

Public Class Dang_ky_online
    ''' <summary>
    ''' Filled in Form1_Load and sent to register_account, checkDeviceRegisterDemo (as inputString
    ''' with "|" as the delimiter) and createSession, so it stays empty if Load has not run.
    ''' </summary>
    Dim macaddress As String
    ''' <summary>
    ''' Becomes True only after register_account returns non-null data, so a caller can read it once
    ''' this form has closed.
    ''' </summary>
    Public Property isRegisterSuccessed As Boolean = False

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both values are read here, before any button can be clicked, because the click handlers
        ' rely on macaddress already being set.
        Label15.Text = MyHelpers.GetHDDFromString(MyHelpers.GetHddSerialNumbers())
        macaddress = AESHelper.GetAllMacAddresses()
    End Sub
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        txtEmail.Focus()
    End Sub
    Private Sub RegisterAccount(username As String, password As String, name As String, phone As String, address As String, description As String, type As String)


        ' The hash replaces the ByVal parameter only, so the local file and the server get the
        ' hash while the caller's pass stays plain text.
        password = AESHelper.MD55(password)
        Dim responsedata As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/register_account", New With {.username = username, .password = password, .name = name, .phone = phone, .address = address, .description = description, .type = type, .app_name = APP_NAME, .macaddress = macaddress})

        ' A null data field is treated as failure; this method then only shows a message and
        ' returns normally, without throwing.
        If responsedata.data IsNot Nothing Then

            MessageBox.Show("Đăng ký tài khoản thành công.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Dim str As String = username & "|" & password
            ' Path_Store is created first because File.WriteAllText fails when the target
            ' directory does not exist.
            If Not Directory.Exists(Path_Store) Then
                Directory.CreateDirectory(Path_Store)
            End If

            ' Ghi nội dung vào tệp tin
            File.WriteAllText(Path_File_Store, str)

            ISREGISTER = True
            Constants.username = username
            isRegisterSuccessed = True

            ' Closing the form does not stop the caller, so btn_dang_ky_Click carries on once this
            ' method returns.
            Me.Close()
        Else
            MessageBox.Show("Đăng ký tài khoản thất bại.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    Private Sub txtPhone_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPhone.KeyPress
        ' Allows control keys such as Backspace, digits and the dot, and blocks everything else.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not (e.KeyChar = ".") Then
            e.Handled = True
        End If

        ' only allow one decimal point
        If e.KeyChar = "." AndAlso (TryCast(sender, System.Windows.Forms.TextBox)).Text.IndexOf("."c) > -1 Then
            e.Handled = True
        End If
    End Sub

    Private Sub btn_dang_nhap_Click(sender As Object, e As EventArgs) Handles btn_dang_nhap.Click
        ' Opens the login form as a modal dialog while this form stays open.
        Dim f As New Dang_Nhap_Online()
        f.ShowDialog()
    End Sub

    Private Sub btn_dang_ky_Click(sender As Object, e As EventArgs) Handles btn_dang_ky.Click
        Dim email As String = txtEmail.Text.Trim()
        Dim pass As String = txtPassword.Text.Trim()
        Dim pass2 As String = txtPassword2.Text.Trim()
        Dim w As Boolean = False
        Dim name As String = txtName.Text.Trim()
        Dim phone As String = txtPhone.Text.Trim()
        Dim address As String = txtAddress.Text.Trim()
        Dim description As String = txtDescription.Text.Trim()
        ' A typeRegis of 0 means no radio button is checked and is rejected later; Gia is used
        ' only by the webhook call.
        Dim typeRegis As Integer = 0
        Dim Gia As Double
        If rdoDungthu.Checked = True Then
            typeRegis = 1
            Gia = 16
        ElseIf rdo6Thang.Checked = True Then
            typeRegis = 2
            Gia = 186
        ElseIf rdo12Thang.Checked = True Then
            typeRegis = 3
            Gia = 366
        ElseIf rdoVinhVien.Checked = True Then
            typeRegis = 4
            Gia = 3660
        End If

        ' The email checks run before the Try block, so the server is contacted only when the
        ' format passes.
        If String.IsNullOrEmpty(email) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ Email", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        If Not IsValidEmailFormat(email) Then
            MessageBox.Show("Địa chỉ email không hợp lệ", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        Try
            Dim responsedata As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/kiemTraEmailTonTai", New With {.username = email, .app_name = APP_NAME})
            ' Any exception here, such as a failed request or data that cannot be converted, goes
            ' to the Catch and shows the connection message.
            Dim ktra_email As Boolean = Convert.ToInt16(responsedata.data) > 0
            If ktra_email Then
                MessageBox.Show("Địa chỉ email: " & email & " đã tồn tại trên hệ thống", "Thông báo")
                txtEmail.Focus()
                txtEmail.SelectAll()
                Exit Sub
            End If

            ' Fields are checked top to bottom, and the first empty or invalid one gets focus and
            ' stops the handler.
            If String.IsNullOrEmpty(pass) Then
                MessageBox.Show("Bạn chưa nhập địa chỉ mật khẩu", "Thông báo")
                txtPassword.Focus()
                Exit Sub
            End If
            If String.IsNullOrEmpty(pass2) Then
                MessageBox.Show("Bạn chưa nhập xác nhận mật khẩu", "Thông báo")
                txtPassword2.Focus()
                Exit Sub
            End If
            If pass <> pass2 Then
                MessageBox.Show("Hai mật khẩu không giống nhau", "Thông báo")
                txtPassword2.Focus()
                Exit Sub
            End If
            If String.IsNullOrEmpty(name) Then
                MessageBox.Show("Bạn chưa nhập tên của bạn", "Thông báo")
                txtName.Focus()
                Exit Sub
            End If
            If String.IsNullOrEmpty(phone) Then
                MessageBox.Show("Bạn chưa nhập số điện thoại", "Thông báo")
                txtPhone.Focus()
                Exit Sub
            End If
            ' The phone must have at least 9 characters, so "12345678" is rejected.
            If Not phone.Length > 8 Then
                MessageBox.Show("Số điện thoại không hợp lệ", "Thông báo")
                txtPhone.Focus()
                Exit Sub
            End If
            If String.IsNullOrEmpty(address) Then
                MessageBox.Show("Bạn chưa nhập địa chỉ", "Thông báo")
                txtAddress.Focus()
                Exit Sub
            End If
            If typeRegis = 0 Then
                MessageBox.Show("Bạn chưa chọn hình thức đăng ký", "Thông báo")
                Exit Sub
            End If

            ' Only the trial type (1) checks the device: if the server returns a user for this
            ' macaddress, that user and the time are shown and nothing is registered.
            If typeRegis = 1 Then
                Dim responsedata_dk As ResponseCheckMac = APIHelper.SendPostRequestWithFallback(Of ResponseCheckMac)("/checkDeviceRegisterDemo", New With {.inputString = macaddress, .delimiterChar = "|", .app_name = APP_NAME})
                Dim response_user As UserData = responsedata_dk.data
                If response_user IsNot Nothing Then
                    Dim name_user As String = response_user.username
                    Dim date_registed As String = Convert.ToDateTime(response_user.date_registed).ToString("dd/MM/yyyy HH:mm:ss")
                    MessageBox.Show("Thiết bị này đã đăng ký tài khoản: " & name_user & " thời điểm: " & date_registed, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
            End If

            ' RegisterAccount returns no result, so createSession, the email and the webhook below
            ' run whether or not the registration succeeded.
            RegisterAccount(email, pass, name, phone, address, description, typeRegis.ToString())
            Dim responsedata_createsession As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/createSession", New With {.username = email, .app_name = APP_NAME, .pcName = PCNAME, .macaddress = macaddress})

            ' Gui email
            Dim rec = email
            Dim subj As String = "Phần mềm sxCAD gửi bạn thông tin tài khoản sử dụng Online"
            ' Every user value is HTML-encoded so that characters such as < or & do not break the
            ' markup, and pass here is still the unhashed text.
            Dim body As String = "<p> <b><span style='color: red;'>Thông tin đăng nhập sxCAD của bạn!</span></b> </p>" _
                         & "<p>- Địa chỉ email: " & WebUtility.HtmlEncode(email) & "</p>" _
                          & "<p>- Mật khẩu: " & WebUtility.HtmlEncode(pass) & "</p>" _
                          & "<p>- Họ tên: " & WebUtility.HtmlEncode(name) & "</p>" _
                           & "<p>- Điện thoại: " & WebUtility.HtmlEncode(phone) & "</p>" _
                            & "<p>- Địa chỉ: " & WebUtility.HtmlEncode(address)
            w = emailapp.SendEmail(emailapp.SENDER_EMAIL, emailapp.SENDER_PASSWORD, rec, subj, body)
            ' A failed send shows nothing; only success shows the reminder to check the spam
            ' folder.
            If w Then
                Dim msgok As String = "Gửi thông tin tài khoản của bạn đến Email thành công." & vbCrLf &
                        "--------------------------------------" & vbCrLf &
                        "CHÚ Ý: KIỂM TRA TRONG SPAM HOẶC THƯ RÁC!"
                MsgBox(msgok, vbInformation, "Thông báo!")
            End If

            ' Gui len webhook
            mdl_webhook.Webhook(name, email, phone, address, "********", "SXCAD", Gia)

        Catch ex As Exception
            ' Every exception in the Try block, including those from RegisterAccount, ends in this
            ' single message.
            MessageBox.Show("Không thể kết nối đến máy chủ. Vui lòng kiểm tra kết nối Internet và thử lại.", "Lỗi kết nối", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Hiển thị thông báo lỗi nếu cần
        End Try
    End Sub
End Class
