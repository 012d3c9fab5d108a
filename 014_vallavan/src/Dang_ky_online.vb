' A Windows Forms online account registration form backed by MySQL. On load it builds the shared
' sqlHelper from a connection string passed through AESHelper.AES_Decrypt and caches this
' machine's MAC address string. The register button validates the fields in a fixed order, rejects
' an email that already exists and, for a trial, rejects a device that has already registered. It
' then calls RegisterAccount, which inserts the user, confirms the row, logs a session, writes a
' local credential file and closes the form. Afterwards an account summary is emailed. The
' remaining handlers open links, zoom icons on hover and copy text boxes to the clipboard.
Imports MySql.Data.MySqlClient
Public Class Dang_ky_online
    ''' <summary>
    ''' Created in Load and used by every query below, so no database call may run before Load has
    ''' finished.
    ''' </summary>
    Dim sqlHelper As MySqlHelper
    ''' <summary>
    ''' MAC address string read once at load; the trial device check uses it, while RegisterAccount
    ''' reads the addresses again for the stored row.
    ''' </summary>
    Dim macaddress As String

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim decryptstrConnectString = AESHelper.AES_Decrypt(strConnectString, password)
        sqlHelper = New MySqlHelper(decryptstrConnectString, True)
        macaddress = AESHelper.GetAllMacAddresses()
    End Sub
    ''' <summary>
    ''' Focus is set here rather than in Load because a control only takes focus once the form is
    ''' visible.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        txtEmail.Focus()
    End Sub
    ''' <summary>
    ''' Expects type "1" to "4", as btn_dang_ky passes; any other value leaves query empty. The
    ''' password parameter is reassigned to its MD55 result, so both the insert and the local file
    ''' receive that value rather than the typed text.
    ''' </summary>
    Private Sub RegisterAccount(username As String, password As String, fullName As String, phone As String, address As String, description As String, type As String)
        Dim query As String = ""
        password = AESHelper.MD55(password)
        If type = "1" Then
            ' The 14 is always replaced by the songay value of config row 1. If that row holds 14,
            ' date_expired becomes today plus 14 days.
            Dim songay As Integer = 14
            Dim dbsongay = sqlHelper.GetSingleValue("select songay from tbl_configs where id=1")
            songay = Convert.ToInt32(dbsongay)
            Dim strInteval = "DATE_ADD(curdate(), INTERVAL " & songay.ToString & " DAY)"
            ' Only the trial insert sets active to '1'; the other three types leave that column to
            ' the table default.
            query = "INSERT INTO tbl_users(username, password, fullname, phone, address, date_registed, description, type, macaddress, date_expired, active) VALUES(@username, @password, @name, @phone, @address, now(), @description, @type, @macaddress, " & strInteval & ", '1')"
        ElseIf type = "2" Then
            ' Types 2, 3 and 4 set the expiry to today plus 6 months, 12 months or 100 years.
            query = "INSERT INTO tbl_users(username, password, fullname, phone, address, date_registed, description, type, macaddress, date_expired) VALUES(@username, @password, @name, @phone, @address, now(), @description, @type, @macaddress, DATE_ADD(curdate(), INTERVAL 6 MONTH))"
        ElseIf type = "3" Then
            query = "INSERT INTO tbl_users(username, password, fullname, phone, address, date_registed, description, type, macaddress, date_expired) VALUES(@username, @password, @name, @phone, @address, now(), @description,  @type, @macaddress, DATE_ADD(curdate(), INTERVAL 12 MONTH))"
        ElseIf type = "4" Then
            query = "INSERT INTO tbl_users(username, password, fullname, phone, address, date_registed, description, type, macaddress, date_expired) VALUES(@username, @password, @name, @phone, @address, now(), @description, @type, @macaddress, DATE_ADD(curdate(), INTERVAL 100 YEAR))"
        End If
        Dim tmpMacAddress = AESHelper.GetAllMacAddresses()
        ' The insert goes through GetSingleValue and its return value is ignored; success is
        ' judged by the COUNT query that follows.
        sqlHelper.GetSingleValue(query,
                                   New MySqlParameter("@username", username),
                                   New MySqlParameter("@password", password),
                                   New MySqlParameter("@name", fullName),
                                   New MySqlParameter("@phone", phone),
                                   New MySqlParameter("@address", address),
                                   New MySqlParameter("@description", description),
                                   New MySqlParameter("@type", type),
                                   New MySqlParameter("@macaddress", tmpMacAddress))

        query = "SELECT COUNT(*) FROM tbl_users WHERE username=@username"
        Dim blnUserExists As Boolean = Convert.ToInt16(sqlHelper.GetSingleValue(query,
                                        New MySqlParameter("@username", username))) > 0

        ' A row found for the username counts as success: a session row is logged, the file is
        ' written and the form closes. Otherwise only an error box is shown.
        If blnUserExists Then
            query = "INSERT INTO tbl_sessions(username, pc_name, start_time, macaddress) VALUES(@username, @pc_name, now(), @macaddress)"
            sqlHelper.GetSingleValue(query,
                                       New MySqlParameter("@username", username),
                                       New MySqlParameter("@pc_name", PCNAME),
                                       New MySqlParameter("@macaddress", tmpMacAddress))

            MessageBox.Show("Đăng ký tài khoản thành công.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The file holds "username|hashedpassword" in one line, and WriteAllText replaces any
            ' earlier content.
            Dim desiredContent As String = username & "|" & password
            ' The folder is created first because WriteAllText does not create missing
            ' directories.
            If Not System.IO.Directory.Exists(Path_Store) Then
                System.IO.Directory.CreateDirectory(Path_Store)
            End If
            System.IO.File.WriteAllText(Path_File_Store, desiredContent)

            ' Sets the shared ISREGISTER flag and Constants.username before the form closes.
            ISREGISTER = True
            Constants.username = username
            Me.Close()
        Else
            MessageBox.Show("Đăng ký tài khoản thất bại.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Accepts control keys, digits and at most one '.': typing "." into "09.1" is rejected, while
    ''' Backspace always passes.
    ''' </summary>
    Private Sub txtPhone_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPhone.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso
            e.KeyChar <> "." Then
            e.Handled = True
        End If
        If e.KeyChar = "." AndAlso DirectCast(sender, TextBox).Text.IndexOf("."c) > -1 Then
            e.Handled = True
        End If
    End Sub

    Private Sub btn_dang_nhap_Click(sender As Object, e As EventArgs) Handles btn_dang_nhap.Click
        ' Opens the login form modally; this form stays open underneath until it returns.
        Dim frm_dang_nhap As New Dang_Nhap_Online
        frm_dang_nhap.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each check shows a message, focuses the field at fault and returns, so only the first
    ''' problem is reported. The email duplicate check hits the database before the remaining fields
    ''' are checked.
    ''' </summary>
    Private Sub btn_dang_ky_Click(sender As Object, e As EventArgs) Handles btn_dang_ky.Click
        Dim email As String = txtEmail.Text.Trim()
        Dim password As String = txtPassword.Text.Trim()
        Dim password2 As String = txtPassword2.Text.Trim()
        Dim fullName As String = txtName.Text.Trim()
        Dim phone As String = txtPhone.Text.Trim()
        Dim address As String = txtAddress.Text.Trim()
        Dim description As String = txtDescription.Text.Trim()
        ' Zero means no radio button is chosen; the type = 0 check below stops registration in
        ' that case.
        Dim type As Integer = 0
        If rdoDungthu.Checked = True Then
            type = 1
        ElseIf rdo6Thang.Checked = True Then
            type = 2
        ElseIf rdo12Thang.Checked = True Then
            type = 3
        ElseIf rdoVinhVien.Checked = True Then
            type = 4
        End If
        If String.IsNullOrEmpty(email) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ Email", "Thông báo")
            txtEmail.Focus()
            Return
        ElseIf IsValidEmailFormat(email) = False Then
            MessageBox.Show("Địa chỉ email không hợp lệ", "Thông báo")
            txtEmail.Focus()
            Return
        End If

        ' Usernames are the email addresses, so this count finds an existing account for the same
        ' email.
        Dim query = "SELECT COUNT(*) FROM tbl_users WHERE username=@username"
        Dim blnUserExists As Boolean = Convert.ToInt16(sqlHelper.GetSingleValue(query, New MySqlParameter("@username", email))) > 0
        If blnUserExists Then
            MessageBox.Show("Địa chỉ email: " & email & " đã tồn tại trên hệ thống", "Thông báo")
            txtEmail.Focus()
            txtEmail.SelectAll()
            Return
        End If
        If String.IsNullOrEmpty(password) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ mật khẩu", "Thông báo")
            txtPassword.Focus()
            Return
        ElseIf String.IsNullOrEmpty(password2) Then
            MessageBox.Show("Bạn chưa nhập xác nhận mật khẩu", "Thông báo")
            txtPassword2.Focus()
            Return
        ElseIf Not String.Equals(password, password2) Then
            MessageBox.Show("Hai mật khẩu không giống nhau", "Thông báo")
            txtPassword2.Focus()
            Return
        ElseIf String.IsNullOrEmpty(fullName) Then
            MessageBox.Show("Bạn chưa nhập tên của bạn", "Thông báo")
            txtName.Focus()
            Return
        End If

        If String.IsNullOrEmpty(phone) Then
            MessageBox.Show("Bạn chưa nhập số điện thoại", "Thông báo")
            txtPhone.Focus()
            Return
        ElseIf phone.Length <= 8 Then
            MessageBox.Show("Số điện thoại không hợp lệ", "Thông báo")
            txtPhone.Focus()
            Return
        End If
        ' Description is the only optional field and is never checked.
        If String.IsNullOrEmpty(address) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ", "Thông báo")
            txtAddress.Focus()
            Return
        End If
        If type = 0 Then
            MessageBox.Show("Bạn chưa chọn hình thức đăng ký", "Thông báo")
            Return
        End If
        ' Only trial registrations check the device. The procedure receives the cached MAC string
        ' with '|' as delimiter, and any returned row counts as a prior registration.
        If type = 1 Then
            ' check đăng ký bản dùng thử của 1 thiết bị
            Dim dbCheckDeviceExist = sqlHelper.ExecuteStoredProcedure("CheckDeviceRegisterDemo",
                                                               New MySqlParameter("@inputString", macaddress),
                                                               New MySqlParameter("@delimiterChar", "|")
                                                               )

            If dbCheckDeviceExist.Rows.Count > 0 Then
                Dim username = dbCheckDeviceExist.Rows(0)("username").ToString()
                ' The first row's username and registration time, formatted dd/MM/yyyy HH:mm:ss,
                ' are shown to identify the earlier account.
                Dim dateregisted = Convert.ToDateTime(dbCheckDeviceExist.Rows(0)("date_registed")).ToString("dd/MM/yyyy HH:mm:ss")
                MessageBox.Show("Thiết bị này đã đăng ký tài khoản: " & username & " thời điểm: " & dateregisted, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        End If
        ' Type is passed as its string form, "1" to "4", to match RegisterAccount's branches.
        Call RegisterAccount(email, password, fullName, phone, address, description, type.ToString())
        Dim femail = email
        Dim fsubject As String = "Phần mềm vallaVan gửi bạn thông tin tài khoản sử dụng Online"
        ' HTML body listing the email, the typed password, name, phone and address.
        Dim fcontent As String = "<p> <b><span style='color: red;'>Thông tin tài khoản của bạn:</span></b> </p>" &
             "<p>- Địa chỉ email: " & email & "</p>" &
                 "<p>- Mật khẩu: " & password & "</p>" &
                 "<p>- Họ tên: " & fullName & "</p>" &
                 "<p>- Điện thoại: " & phone & "</p>" &
                 "<p>- Địa chỉ: " & address

        ' The success box appears only when SendEmail returns True; nothing is shown when it
        ' returns False.
        Dim result As Boolean = emailapp.SendEmail(emailapp.SENDER_EMAIL, emailapp.SENDER_PASSWORD, femail, fsubject, fcontent)
        If result = True Then
            MsgBox("Gửi thông tin tài khoản của bạn đến Email thành công.", MsgBoxStyle.Information, "Thông báo!")
        End If
    End Sub
    ''' <summary>
    ''' Each icon handler opens its stored address through Process.Start, which hands it to the
    ''' default handler.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub
#Region "CODE ZOOM ẢNH KHI HOVER VÀO MOUSE"
    ''' <summary>
    ''' A single size shared by all four icons. Each MouseEnter stores a size and each MouseLeave
    ''' restores it, so it depends on enter and leave events arriving in pairs.
    ''' </summary>
    Dim initialSize As Size
    ''' <summary>
    ''' Grows the icon by a tenth of its current size, with CInt rounding: 50x40 becomes 55x44.
    ''' MouseLeave then sets it to whatever initialSize holds.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = Pic_facebook.Size
        ' Phóng to hiệu ứng
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Khôi phục kích thước ban đầu
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        ' Phóng to hiệu ứng
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Khôi phục kích thước ban đầu
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        ' Phóng to hiệu ứng
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Khôi phục kích thước ban đầu
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        ' Phóng to hiệu ứng
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Khôi phục kích thước ban đầu
        Pic_facebook.Size = initialSize
    End Sub
#End Region

    ''' <summary>
    ''' Each copy button puts the text of one fixed box on the clipboard: Button4 copies TextBox11,
    ''' Button5 TextBox10, Button6 TextBox9, Button7 TextBox8 and Button8 TextBox14.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Clipboard.SetText(TextBox11.Text)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Clipboard.SetText(TextBox10.Text)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Clipboard.SetText(TextBox9.Text)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Clipboard.SetText(TextBox8.Text)
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Clipboard.SetText(TextBox14.Text)
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
    End Sub
End Class
