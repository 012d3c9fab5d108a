' Lets the current user change their password. The constructor decrypts the stored connection
' string and creates the database helper, and loading the form locks the username field to the
' current user. On update, the three inputs are checked in order and the old password is verified
' against tbl_users. The new value is then written to the table and to a local file, and the form
' closes.
Imports System.Security.Cryptography
Imports MySql.Data.MySqlClient
Imports System.IO

Public Class Doi_Mat_Khau
    Inherits System.Windows.Forms.Form

    Private _mySqlHelper As MySqlHelper
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Decrypts the connection string held in Constants with the shared passphrase. If
        ' decryption fails, AES_Decrypt returns Nothing, and that value is passed to the helper.
        Dim strdb As String = AESHelper.AES_Decrypt(Constants.strConnectString, Constants.password)
        Me._mySqlHelper = New MySqlHelper(strdb, True)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Doi_Mat_Khau_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.tbUser.Text = Constants.username
        ' The queries use Constants.username rather than this box, and read-only keeps the
        ' displayed name matching it.
        Me.tbUser.ReadOnly = True
    End Sub


    Private Sub btn_cap_nhat_Click(sender As Object, e As EventArgs) Handles btn_cap_nhat.Click
        Dim txt_password_old As String = Me.txtpassold.Text.Trim()
        Dim txt_password_new As String = Me.txtpassnew.Text.Trim()
        Dim txt_password_confirm As String = Me.txtpassrenew.Text.Trim()

        ' Checks stop at the first failure and focus the field to correct. Inputs are trimmed, so
        ' a spaces-only entry counts as empty.
        If String.IsNullOrEmpty(txt_password_old) Then
            MessageBox.Show("Bạn chưa nhập mật khẩu cũ", "Thông báo")
            Me.txtpassold.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(txt_password_new) Then
            MessageBox.Show("Bạn chưa nhập mật khẩu mới", "Thông báo")
            Me.txtpassnew.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(txt_password_confirm) Then
            MessageBox.Show("Bạn chưa nhập xác nhận mật khẩu mới", "Thông báo")
            Me.txtpassrenew.Focus()
            Exit Sub
        End If
        ' A mismatch exits without focusing a field and before any database call.
        If Not (txt_password_new = txt_password_confirm) Then
            MessageBox.Show("Hai mật khẩu mới không giống nhau", "Thông báo")
            Exit Sub
        End If
        ' Both passwords pass through the same md5 call, so the SELECT compares and the UPDATE
        ' stores values in one form.
        txt_password_old = md5(txt_password_old)
        txt_password_new = md5(txt_password_new)
        Dim sql As String = "SELECT COUNT(*) FROM tbl_users WHERE username=@username and password=@password"
        ' A count of 0 means no row matches this username with the old value. The method then
        ' shows an error and changes nothing.
        Dim err = Convert.ToInt16(Me._mySqlHelper.GetSingleValue(sql,
                                                                 New MySqlParameter("@username", Constants.username),
                                                                 New MySqlParameter("@password", txt_password_old))) = 0
        If err Then
            MessageBox.Show("Tên đăng nhập hoặc mật khẩu không chính xác", "Thông báo",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Runs only after the check above passes, and targets the same username parameter.
        Me._mySqlHelper.GetSingleValue("update tbl_users set password=@password where username=@username",
                                       New MySqlParameter("@username", Constants.username),
                                       New MySqlParameter("@password", txt_password_new))

        ' cập nhật vào file luu mat khau
        Dim str_ini As String = String.Format("{0}|{1}", Constants.username, txt_password_new)
        ' Creates the folder first so that WriteAllText can write the file. The file is
        ' overwritten with "username|newvalue", using the transformed new password.
        If Not Directory.Exists(Constants.Path_Store) Then
            Directory.CreateDirectory(Constants.Path_Store)
        End If
        IO.File.WriteAllText(Constants.Path_File_Store, str_ini)

        MessageBox.Show("Đã cập nhật mật khẩu mới thành công", "Thông báo")
        Me.Close()

    End Sub


End Class
