''' <summary>
''' Registers a typed license key with a remote server and binds it to this PC. Button3 runs a fixed
''' chain: a connectivity check, an empty check and a local format check, then three POST requests
''' in order: does the key exist, is it already registered (sent with the disk serial), and finally
''' save this PC's details. Every rejection shows a message, re-enables the key box and stops there;
''' success, or finding the key already registered here, closes the form instead. The box is
''' disabled first so the key cannot be edited while the checks run.
''' </summary>
Public Class Active
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Try

            ''kiểm tra chuỗi nhập
            txtMa_Su_Dung.Enabled = False
            If Not MyHelpers.CheckInternetConnection() Then

                MsgBox("Để kích hoạt bản quyền sxcad yêu cầu phải có kết nối Internet.", MsgBoxStyle.Exclamation, "Thông báo!")
                txtMa_Su_Dung.Enabled = True
                Return
            End If
            Dim serialKey As String = txtMa_Su_Dung.Text.Trim()
            ' Kiểm tra chuỗi có rỗng không
            If String.IsNullOrEmpty(serialKey) Then

                MsgBox("Bạn chưa nhập mã bản quyền.", MsgBoxStyle.Information, "Thông báo!")
                txtMa_Su_Dung.Enabled = True
                txtMa_Su_Dung.Focus()
                Return
            End If

            ' kiểm tra format nhập vào sai
            Dim isKeyFormateCorrect As Boolean = MyHelpers.ValidateSerialKey(serialKey)
            If Not isKeyFormateCorrect Then

                MsgBox("Mã bản quyền không hợp lệ.", MsgBoxStyle.Information, "Thông báo!")
                txtMa_Su_Dung.Enabled = True
                txtMa_Su_Dung.Focus()
                Return
            End If


            ''kiểm tra key có tồn tại trên webserver hay không
            Dim resultLic As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/checkKeyExistOnServer", New With {.key = serialKey})
            ' Here "400" means the server rejected the key as malformed or unknown.
            If resultLic.message.ToString = "400" Then
                ' doan nay xu ly ket qua tra ve tu api phia server neu co loi thi can xu ly message het o day
                MsgBox("Sai cú pháp hoặc mã sử dụng không tồn tại, vui lòng liên hệ zalo: 0900000000.", MsgBoxStyle.Exclamation, "Thông báo!")
                txtMa_Su_Dung.Enabled = True
                txtMa_Su_Dung.Focus()
                Return
            End If
            ''key nay phu hop de dang ky
            '' gui len server check xem key da dang ky chua
            Dim returnDataObject As LicenseStatus = APIHelper.SendPostRequestWithFallback(Of LicenseStatus)("/checkLicenseOnlineForRegister", New With {.key = serialKey, MyHelpers.HDD_SERIAL})

            ' In this second reply "400" means the key is taken by another machine; License then
            ' holds that registration's PC name and creation time.
            If returnDataObject.Message = "400" Then
                Dim itemReturnError As ItemLicense = returnDataObject.License
                Dim infoErr As String = "Key: " & serialKey & " đã được đăng ký tại PC: " & itemReturnError.PCNAME & " - Vào lúc: " & itemReturnError.CREATED_DATE.ToString("dd/MM/yyyy HH:mm:ss")
                MessageBox.Show(infoErr)
                txtMa_Su_Dung.Enabled = True
                Return
            End If

            ' A reply without "400" that still carries a License is treated as this machine's own
            ' earlier registration, so nothing is re-sent.
            If Not returnDataObject.License Is Nothing Then
                MsgBox("Bạn đã đăng ký bản quyền ở chính máy này rồi, không cần đăng ký lại.", MsgBoxStyle.Information, "Thông báo!")
                Me.Close()
                Return
            End If

            ' Reaching this point means the key exists and has no registration, so this PC's
            ' details are gathered for it.
            Dim itemRegister As ItemLicense = MyHelpers.GetAllPCInfo(serialKey)
            ' The anonymous object takes its member names from the ItemLicense properties it
            ' copies.
            Dim resultRegister As ResponsedData = APIHelper.SendPostRequestWithFallback(Of ResponsedData)("/saveKeyLicenseToServer", New With {itemRegister.ID, itemRegister.SERIAL_KEY, itemRegister.HDD, itemRegister.PCNAME, itemRegister.CREATED_DATE})

            ' Only "200" counts as success; any other message is a failure.
            If resultRegister.message = "200" Then
                MsgBox("Bạn đã đăng ký bản quyền thành công. Khởi động lại AutoCAD để hoàn tất", MsgBoxStyle.Information, "Thông báo!")
                Me.Close()
            Else
                MsgBox("Đăng ký thất bại, vui lòng liên hệ zalo: 0900000000.", MsgBoxStyle.Information, "Thông báo!")
                txtMa_Su_Dung.Enabled = True
            End If
        Catch ex As Exception
            ' Any exception, including a failed request, lands here and unlocks the box so the
            ' user can retry.
            MsgBox(ex.Message)
            txtMa_Su_Dung.Enabled = True
        End Try
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.Close()
    End Sub

End Class
