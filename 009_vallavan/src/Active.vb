' Runs a license activation form. The activate button first checks internet access. It then passes
' the trimmed key through a local format check, a server existence check and a server registration
' check. Only after all of these does it collect this machine's information and save it to the
' server. Each step stops at its first failure with a message box, while the remaining handlers
' only open links and enlarge picture icons on hover.
Imports sxcad.MyHelpers
Imports sxcad.Module_sxcad
Imports sxcad.mdl20052021

Public Class Active

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Me.txtMa_Su_Dung.Enabled = False
        txtMa_Su_Dung.Enabled = False

        ' Internet access is checked before the key is read, so an offline user is stopped before
        ' any validation runs.
        If IsConnectedToInternet() = False Then
            MsgBox("Để kích hoạt bản quyền sxcad yêu cầu phải có kết nối Internet.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
            Exit Sub
        End If

        Dim SerialKey As String
        Dim ketqua1, ketqua2 As Boolean

        ' Trimming means a key made only of spaces counts as empty below.
        SerialKey = txtMa_Su_Dung.Text.Trim

        If String.IsNullOrEmpty(SerialKey) = True Then
            MsgBox("Bạn chưa nhập mã bản quyền.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Thông báo!")
            ' Each key-format failure re-enables and focuses the text box so the user can correct
            ' the key and retry.
            Me.txtMa_Su_Dung.Enabled = True
            Me.txtMa_Su_Dung.Focus()
            Exit Sub
        End If

        ketqua1 = MyHelpers.ValidateSerialKey(SerialKey)
        If ketqua1 = False Then
            MsgBox("Mã bản quyền không hợp lệ.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Thông báo!")
            Me.txtMa_Su_Dung.Enabled = True
            Me.txtMa_Su_Dung.Focus()
            Exit Sub
        End If

        ' This is reached only after the local format check passes, so the server is only queried
        ' for well-formed keys.
        ketqua2 = MyHelpers.CheckKeyHasExistedServer(SerialKey)
        If ketqua2 = False Then
            MsgBox("Sai cú pháp hoặc mã sử dụng không tồn tại, vui lòng liên hệ zalo: 0900000000.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
            Me.txtMa_Su_Dung.Enabled = True
            Me.txtMa_Su_Dung.Focus()
            Exit Sub
        End If

        Dim licenseStatus As LicenseStatus = MyHelpers.CheckLicenseOnlineForRegister(SerialKey)

        ' A status that is not valid means the key is already registered elsewhere, and the
        ' returned license supplies the machine name and creation time shown to the user.
        If licenseStatus.IsValid = False Then
            Dim lic As ItemLicense = licenseStatus.License

            Dim msg As String = "Key: " & SerialKey & " đã được đăng ký tại PC: " & lic.PCNAME & " - Vào lúc: " & lic.CREATED_DATE.ToString("dd/MM/yyyy HH:mm:ss")
            MessageBox.Show(msg)
            Exit Sub

        End If

        ' Machine information is gathered only after every check has passed, and the save result
        ' alone decides which final message appears.
        Dim item As ItemLicense = MyHelpers.GetAllPCInfo(SerialKey)
        Dim ketquasave As Boolean = MyHelpers.SaveLicenseKeyToServer(item)
        If ketquasave = True Then

            MsgBox("Bạn đã đăng ký bản quyền thành công. Khởi động lại AutoCAD để hoàn tất", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Thông báo!")

        Else
            MsgBox("Đăng ký thất bại, vui lòng liên hệ zalo: 0900000000.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Thông báo!")

        End If


    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.Close()
    End Sub


    Private Sub pic_sxCAD_Click(sender As Object, e As EventArgs) Handles pic_sxCAD.Click
        ' Opens the link value from the imported modules with the system's default handler, as the
        ' other icon clicks do.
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

#Region "tăng kích thước hình ảnh"

    ''' <summary>
    ''' Shared by all four icons: each MouseEnter stores that icon's current size here before
    ''' growing it, and the matching MouseLeave restores from it.
    ''' </summary>
    Dim initialSize As Size

    Private Sub pic_sxCAD_MouseEnter(sender As Object, e As EventArgs) Handles pic_sxCAD.MouseEnter
        initialSize = pic_sxCAD.Size
        ' Grows both dimensions by a tenth, so a 40 by 40 icon becomes 44 by 44.
        Me.pic_sxCAD.Size += New Size(pic_sxCAD.Width * 0.1, pic_sxCAD.Height * 0.1)
    End Sub

    Private Sub pic_sxCAD_MouseLeave(sender As Object, e As EventArgs) Handles pic_sxCAD.MouseLeave
        Me.pic_sxCAD.Size = initialSize
    End Sub


    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        ' Same enlarge step as the other icons, and leaving restores the size just stored in
        ' initialSize.
        Me.pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        Me.pic_zalo.Size = initialSize
    End Sub


    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        Me.pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        Me.pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Me.Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Me.Pic_facebook.Size = initialSize
    End Sub
#End Region

End Class
