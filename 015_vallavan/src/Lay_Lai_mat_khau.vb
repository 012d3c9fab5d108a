''' <summary>
''' Handles a forgotten password by email address. On load, the address box is prefilled from
''' My.Settings.username and AESHelper.GetAllMacAddresses is stored in macaddress. The button
''' validates the address, asks for confirmation, then posts it with Constants.APP_NAME to
''' /resetPassword. When the server accepts, the new password it returns is put into an HTML message
''' and sent to that same address through emailapp.SendEmail. The mail step's outcome is reported
''' separately from the reset itself. Any exception during the request or the send shows a generic
''' connection warning.
''' </summary>
Public Class Lay_Lai_mat_khau
    Dim macaddress As String = ""
    Private Sub btn_dang_nhap_Click(sender As Object, e As EventArgs) Handles btn_dang_nhap.Click
        Dim pass_reset As String = txtEmail.Text.Trim
        If (String.IsNullOrEmpty(pass_reset)) Then
            MessageBox.Show("Bạn chưa nhập địa chỉ Email", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        If Not Constants.IsValidEmailFormat(pass_reset) Then
            MessageBox.Show("Địa chỉ email không hợp lệ", "Thông báo")
            txtEmail.Focus()
            Exit Sub
        End If
        Dim result = MessageBox.Show("Bạn muốn khôi phục mật khẩu?" & _
                            Environment.NewLine & _
                            "Mật khẩu mới sẽ gởi qua email: " & pass_reset, _
                            "Thông báo", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then
            Try
                Dim responsed As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/resetPassword", New With {.username = pass_reset, .app_name = Constants.APP_NAME})

                ' Unlike the change-password form, the "200" status is read from message here. On
                ' success, data carries the new password; on failure, data holds the text shown to
                ' the user.
                If responsed.message.ToString() = "200" Then
                    Dim pass_gui As String = responsed.data.ToString()

                    Dim username As String = pass_reset
                    Dim tieude As String = "Phần mềm sxCAD gửi bạn thông tin mật khẩu khôi phục"
                    Dim thongtin As String = "<p> <b><span style='color: red;'>Thông tin đăng nhập sxCAD của bạn!</span></b> " _
                                    & "</p><p>- Địa chỉ email: " & pass_reset & "</p>" _
                                    & "<p>- Mật khẩu mới: <span style='font-weight: bold; color: red; font-size: 18px;'>" & pass_gui & "</span></p><p><i>Ghi chú: Khi login vào SXCAD, bạn cần thay đổi mật khẩu mới để đảm bảo an toàn bảo mật</i></p>"
                    ' The reset address is also the recipient. A False return means the server has
                    ' already issued a new password that the user has not received.
                    Dim isSuccess As Boolean = emailapp.SendEmail(emailapp.SENDER_EMAIL, emailapp.SENDER_PASSWORD, username, tieude, thongtin)
                    If isSuccess Then
                        Dim thongbao As String = "Mật khẩu mới đã được gởi qua email của bạn." & vbCrLf & "--------------------------------------" & vbCrLf & "CHÚ Ý: KIỂM TRA TRONG SPAM HOẶC THƯ RÁC!"
                        MsgBox(thongbao, MsgBoxStyle.Information, "Thông báo!")
                    Else
                        MessageBox.Show("Mật khẩu đã được khôi phục nhưng không thể gởi email. Vui lòng thử lại.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show(CStr(responsed.data), "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                MessageBox.Show("Không thể kết nối đến máy chủ. Vui lòng kiểm tra kết nối Internet và thử lại.", "Lỗi kết nối", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub

    Private Sub Lay_Lai_mat_khau_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        macaddress = AESHelper.GetAllMacAddresses()
        ' KeyPreview lets the form see key events before the focused control receives them.
        Me.KeyPreview = True
        If My.Settings.username <> "" Then
            txtEmail.Text = My.Settings.username
        End If
    End Sub
End Class
