''' <summary>
''' Lets the signed-in user change their password. On load, a read-only user box is filled from
''' Constants.username, or from My.Settings.username if that is empty. The update button checks the
''' three password boxes, passes the old and new passwords through AESHelper.MD55, and posts them to
''' /changePassword. When the server returns "200", the username and converted new password are
''' written as "user|pass" to Constants.Path_File_Store and the form closes. The changed flag lets
''' the error handler tell a failure before the server accepted the change from a failure while
''' saving that local file.
''' </summary>
Public Class Doi_Mat_Khau

    Private Sub Doi_Mat_Khau_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If My.Settings.username <> "" Then
            tbUser.Text = My.Settings.username
        End If
        ' Constants.username is checked second, so it overrides the saved setting when both are
        ' set.
        If Constants.username <> "" Then
            tbUser.Text = Constants.username
        End If
        tbUser.ReadOnly = True
    End Sub

    Private Sub btn_cap_nhat_Click(sender As Object, e As EventArgs) Handles btn_cap_nhat.Click
        Dim passold As String = txtpassold.Text.Trim
        Dim passnew As String = txtpassnew.Text.Trim
        Dim passrenew As String = txtpassrenew.Text.Trim
        If (String.IsNullOrEmpty(passold)) Then
            MessageBox.Show("Bạn chưa nhập mật khẩu cũ", "Thông báo")
            txtpassold.Focus()
            Exit Sub
        End If
        If (String.IsNullOrEmpty(passnew)) Then
            MessageBox.Show("Bạn chưa nhập mật khẩu mới", "Thông báo")
            txtpassnew.Focus()
            Exit Sub
        End If
        If (String.IsNullOrEmpty(passrenew)) Then
            MessageBox.Show("Bạn chưa nhập xác nhận mật khẩu mới", "Thông báo")
            txtpassrenew.Focus()
            Exit Sub
        End If
        If (passnew <> passrenew) Then
            MessageBox.Show("Hai mật khẩu mới không giống nhau", "Thông báo")
            Exit Sub
        End If
        ' With no session username yet, the read-only box value is stored into Constants.username
        ' so the request below has a user to send.
        If Constants.username = Nothing Then
            Constants.username = tbUser.Text.Trim
        End If
        passold = AESHelper.MD55(passold)
        passnew = AESHelper.MD55(passnew)

        Dim changed As Boolean = False
        Try
            Dim responsed As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/changePassword", New With {.username = Constants.username, .password_old = passold, .password_new = passnew})
            If responsed Is Nothing Then
                MessageBox.Show("Không nhận được phản hồi từ máy chủ. Vui lòng thử lại.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Success is signalled by data equal to "200". Any other value shows the server's
            ' message and leaves the form open for another try.
            If responsed.data = "200" Then
                changed = True
                Dim user_pass As String = Constants.username & "|" & passnew
                If Not IO.Directory.Exists(Constants.Path_Store) Then
                    IO.Directory.CreateDirectory(Constants.Path_Store)
                End If
                IO.File.WriteAllText(Constants.Path_File_Store, user_pass)
                MessageBox.Show(responsed.message, "Thông báo")
                Me.Close()
            Else
                MessageBox.Show(responsed.message, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            If changed Then
                MessageBox.Show("Mật khẩu đã được đổi trên máy chủ nhưng không lưu được thông tin đăng nhập trên máy: " & ex.Message, "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                MessageBox.Show("Không thể kết nối đến máy chủ. Vui lòng kiểm tra kết nối Internet và thử lại.", "Lỗi kết nối", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Try
    End Sub
End Class
