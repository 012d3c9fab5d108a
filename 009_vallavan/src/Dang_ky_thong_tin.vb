' Collects a trial registrant's name, email and phone, checks them, then builds a license record
' stamped with today's date and this machine's MAC address string and passes it to
' mdl_demo_day.SaveLicenseInfo. Checking stops at the first field that fails: it shows an error
' and returns focus to that box, so nothing is saved until every check passes. On success the form
' tells the user to restart AutoCAD and closes. On failure it stays open for another try. Four
' picture boxes open the links held in Module_vallavan.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Public Class Dang_ky_thong_tin
    ''' <summary>
    ''' The checks run in a fixed order: empty name, empty email, email format, empty phone, then
    ''' phone format. Each one exits before any later check or the save. String.IsNullOrEmpty
    ''' accepts an entry of only spaces, so that case falls through to the format checks.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim fullname As String = txtFullName.Text
        Dim email As String = txtEmail.Text
        Dim phone As String = txtPhone.Text
        If String.IsNullOrEmpty(fullname) = True Then
            MessageBox.Show("Bạn chưa nhập họ tên", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtFullName.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(email) = True Then
            MessageBox.Show("Bạn chưa địa chỉ email", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtEmail.Focus()
            Exit Sub
        End If
        If mdl_demo_day.IsEmail(email) = False Then
            MessageBox.Show("Địa chỉ email không đúng định dạng.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtEmail.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(phone) = True Then
            MessageBox.Show("Bạn chưa nhập số điện thoại", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtPhone.Focus()
            Exit Sub
        End If
        If mdl_demo_day.IsPhoneNumber(phone) = False Then
            MessageBox.Show("Số điện thoại không hợp lệ", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtPhone.Focus()
            Exit Sub
        End If

        Dim MacAddress As String = mdl_demo_day.GetStringMacAddress()
        Dim Lic As New mdl_demo_day.LicenseInfo
        ' The "/" in this custom format is the current culture's date separator, so the stored
        ' text can differ between machines.
        Lic.dateStart = DateTime.Now.ToString("dd/MM/yyyy")
        Lic.fullName = fullname
        Lic.email = email
        Lic.phone = phone
        Lic.macAddress = MacAddress
        ' Only this Boolean picks the message. The form closes just on True, so after a False the
        ' typed values remain for a retry.
        Dim kt As Boolean = mdl_demo_day.SaveLicenseInfo(Lic)
        If kt = True Then
            MessageBox.Show("Bạn đã đăng ký dùng thử thành công, Tắt AutoCAD và bật lại để sử dụng.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Else
            MessageBox.Show("Đăng ký không thành công, bạn vui lòng kiểm tra lại kết nối mạng.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub pic_vallaVan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_vallaVan.Click
        ' Process.Start hands the stored string to the shell, which opens it with its default
        ' handler.
        System.Diagnostics.Process.Start(Module_vallavan.link_WB)
    End Sub

    Private Sub Pic_facebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(Module_vallavan.link_FB)
    End Sub

    Private Sub pic_zalo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(Module_vallavan.link_ZL)
    End Sub

    Private Sub pic_youtube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(Module_vallavan.link_YTB)
    End Sub
End Class
