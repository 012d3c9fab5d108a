' Keeps a time-limited offline grace record in the current user's registry, separate from the
' value RegistryManager stores. SaveCache writes "username|hddSerial|expiry" encrypted with
' AES_Encrypt. IsValidCache decrypts the record and requires its second field to equal HDD_SERIAL
' and its expiry to be in the future. ClearCache removes the whole key.
Imports System.Security.Cryptography
Imports Microsoft.Win32

Public Class OfflineCache
    Private Const REG_PATH As String = "SOFTWARE\sxCAD_Grace"
    Private Const REG_VALUE As String = "grace_data"

    ' Ghi cache sau login thành công
    Public Shared Sub SaveCache(username As String, hddSerial As String, graceDays As Integer)
        Try
            ' Expiry is local time; a graceDays value of 0 or less yields a record that
            ' IsValidCache rejects.
            Dim expire As DateTime = DateTime.Now.AddDays(graceDays)
            Dim raw As String = $"{username}|{hddSerial}|{expire.ToString("yyyy-MM-dd HH:mm:ss")}"
            Dim encrypted As String = AES_Encrypt(raw, MY_KEY) ' Dùng chung hàm AES_Encrypt từ script cũ

            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_PATH)
                key.SetValue(REG_VALUE, encrypted)
            End Using
        Catch ex As Exception
            ' Xử lý lỗi nếu cần
        End Try
    End Sub

    ' Kiểm tra cache còn hạn không
    Public Shared Function IsValidCache() As Boolean
        Try
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_PATH)
                If key Is Nothing Then Return False

                Dim value As Object = key.GetValue(REG_VALUE)
                If value Is Nothing Then Return False

                Dim decrypted As String = AES_Decrypt(value.ToString(), MY_KEY)
                If decrypted Is Nothing Then Return False

                Dim parts = decrypted.Split("|"c)
                If parts.Length < 3 Then Return False

                Dim cachedHDD As String = parts(1)
                ' Parsed with the current culture from the "yyyy-MM-dd HH:mm:ss" text written by
                ' SaveCache; a parse error goes to the catch and returns False.
                Dim expire As DateTime = DateTime.Parse(parts(2))

                Return cachedHDD = MyHelpers.HDD_SERIAL AndAlso expire > DateTime.Now
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Xoá cache (khi bị thu hồi license server)
    Public Shared Sub ClearCache()
        Try
            ' Passing False makes a missing key a no-op rather than an error.
            Registry.CurrentUser.DeleteSubKey(REG_PATH, False)
        Catch ex As Exception
            ' Bỏ qua
        End Try
    End Sub
End Class
