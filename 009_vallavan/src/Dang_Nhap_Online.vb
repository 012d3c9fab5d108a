' Logs a user in against a MySQL user table and records an open session for this machine. On load
' the form decrypts the connection string, builds the shared sqlHelper and gathers the machine's
' MAC addresses. The login click then runs ordered checks (credentials, active flag, expiry date,
' open sessions) and stops with a message at the first failure. On success it sets the shared
' username and login flag, inserts a session row, writes the credentials to a local file and
' closes. The register link hides this form while registration runs and fills in the email
' afterward.
Imports MySql.Data.MySqlClient

Public Class Dang_Nhap_Online
    ''' <summary>
    ''' Created in the Load handler; every query in the login click depends on it, so the click must
    ''' not run before Load.
    ''' </summary>
    Dim sqlHelper As MySqlHelper
    ''' <summary>
    ''' MAC address string gathered at load; it is passed to the device check with a '|' delimiter
    ''' and stored with each new session.
    ''' </summary>
    Private macaddress As String = ""

    Private Sub FrmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str_conn As String = AESHelper.AES_Decrypt(strConnectString, Constants.password)
        sqlHelper = New MySqlHelper(str_conn, True)
        macaddress = AESHelper.GetAllMacAddresses()
    End Sub

    Private Sub lblRegister_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblRegister.LinkClicked
        Dim frm_register As New Dang_ky_online
        Me.Hide()
        ' ShowDialog blocks until the registration form closes, so the lines below run only
        ' afterward.
        frm_register.ShowDialog(Me)
        Me.Show()
        Me.BringToFront()
        ' ISREGISTER and username are shared values set outside this form; after a successful
        ' registration the new account name fills the email box and only the password is left to
        ' type.
        If ISREGISTER Then
            txtEmail.Text = username
            txtPassword.Text = ""
            txtPassword.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Writes a single 'user|password' line to the store file, replacing any earlier content; the
    ''' caller passes the MD55 value, not the typed password.
    ''' </summary>
    Private Sub StoreCurrentUserLogin(ByVal _currentUser As String, ByVal _password As String)
        Dim line As String = _currentUser & "|" & _password

        If Not System.IO.Directory.Exists(Constants.Path_Store) Then
            System.IO.Directory.CreateDirectory(Constants.Path_Store)
        End If

        System.IO.File.WriteAllText(Constants.Path_File_Store, line)
    End Sub

    Private Sub FrmLogin_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            ' Reuses the login handler, which ignores its sender and event arguments, so Nothing
            ' is passed.
            btn_dang_nhap_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btn_dang_nhap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_dang_nhap.Click
        Dim username As String = txtEmail.Text.Trim()
        Dim password As String = txtPassword.Text.Trim()
        If (String.IsNullOrEmpty(username)) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ Email", "Thông báo")
            txtEmail.Focus()
            Return
        End If

        If (Not Constants.IsValidEmailFormat(username)) Then
            MessageBox.Show("Địa chỉ email không hợp lệ", "Thông báo")
            txtEmail.Focus()
            Return
        End If

        If (String.IsNullOrEmpty(password)) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ mật khẩu", "Thông báo")
            txtPassword.Focus()
            Return
        End If

        ' From here on, password holds the MD55 result; every query compares it with the stored
        ' column, and the same value is saved to the file later.
        password = AESHelper.MD55(password)
        Dim sql_string As String = "SELECT COUNT(*) FROM tbl_users WHERE username=@username and password=@password"
        ' Each check repeats the earlier conditions and adds one, so the message names the first
        ' condition not met: correct credentials with active=0 pass here and stop at the next
        ' check.
        Dim is_exist_account As Boolean = Convert.ToInt16(sqlHelper.GetSingleValue(sql_string, New MySqlParameter("@username", username), New MySqlParameter("@password", password))) > 0
        If (Not is_exist_account) Then
            MessageBox.Show("Tên đăng nhập, hoặc mật khẩu không đúng.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        sql_string = "SELECT COUNT(*) FROM tbl_users WHERE username=@username and password=@password and active=1"
        Dim is_active_account As Boolean = Convert.ToInt16(sqlHelper.GetSingleValue(sql_string, New MySqlParameter("@username", username), New MySqlParameter("@password", password))) > 0
        If (Not is_active_account) Then
            MessageBox.Show("Tài khoản của bạn đã bị khóa hoặc chưa được kích hoạt.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' DATEDIFF >= 0 keeps accounts that expire today or later; a date_expired of yesterday
        ' gives -1 and fails. Despite its name, is_expired is True while the account is still
        ' valid.
        sql_string = "SELECT COUNT(*) FROM tbl_users WHERE username=@username and password=@password and active=1 and DATEDIFF(date_expired, CURDATE()) >=0"
        Dim is_expired As Boolean = Convert.ToInt16(sqlHelper.GetSingleValue(sql_string, New MySqlParameter("@username", username), New MySqlParameter("@password", password))) > 0
        If (Not is_expired) Then
            Dim _expired As String = Convert.ToDateTime(sqlHelper.GetSingleValue("select date_expired from tbl_users where username=@username", New MySqlParameter("@username", username))).ToString("dd/MM/yyyy")
            MessageBox.Show("Tài khoản của bạn đã hết thời gian sử dụng từ ngày: " & _expired & ".", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' A session row with a null end_time counts as an open login from any PC.
        sql_string = "SELECT COUNT(*) FROM tbl_sessions WHERE username=@username and end_time is null"
        Dim is_logined As Boolean = Convert.ToInt16(sqlHelper.GetSingleValue(sql_string, New MySqlParameter("@username", username))) > 0
        If (is_logined) Then
            Dim tblMac As DataTable = sqlHelper.ExecuteStoredProcedure("CheckDeviceRegisterMacAddress", New MySqlParameter("@inputString", macaddress), New MySqlParameter("@delimiterChar", "|"), New MySqlParameter("@username", username))
            ' Any row from the procedure lets the login go on despite the open session; with no
            ' rows, the open session's PC name and start time are shown and the login stops.
            If tblMac.Rows.Count > 0 Then
            Else
                ' username is joined into the query text, so it is escaped with the connector's
                ' EscapeString first.
                Dim rs_session As DataRow = sqlHelper.SelectFirstRow("select start_time, pc_name from tbl_sessions WHERE username='" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(username) & "' and end_time is null")
                MessageBox.Show("Tài khoản của bạn đang login tại PC Name: " + rs_session("pc_name") + " - vào lúc: " + Convert.ToDateTime(rs_session("start_time")).ToString("dd/MM/yyyy HH:mm:ss"), "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        End If
        ' The shared username is set only after every check has passed.
        Constants.username = username
        sql_string = "INSERT INTO tbl_sessions(username, pc_name, start_time, macaddress) VALUES(@username, @pc_name, now(), @macaddress)"
        ' GetSingleValue only runs the insert, and its result is ignored; the start time comes
        ' from the server's now().
        sqlHelper.GetSingleValue(sql_string, New MySqlParameter("@username", username), New MySqlParameter("@pc_name", Constants.PCNAME), New MySqlParameter("@macaddress", macaddress))

        StoreCurrentUserLogin(username, password)
        Constants.ISLOGINDED = True

        MessageBox.Show("Đăng nhập thành công.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim frm As New Active
        ' Opens the Active form modally; this form uses no result from it.
        frm.ShowDialog()
    End Sub
End Class
