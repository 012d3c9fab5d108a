Imports Microsoft.Win32

Public Class RegistryManager
    Private Const REG_KEY As String = "SOFTWARE\sxCAD_Premium"
    Private Const REG_VALUE As String = "licenseInfo"

    Public Shared Function WriteKey(ByVal value As String) As Boolean
        Try
            Using key As RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_KEY)
                key.SetValue(REG_VALUE, value)
            End Using
            Return True ' Trả về True nếu thành công
        Catch ex As Exception
            Return False ' Trả về False nếu có lỗi xảy ra
        End Try
    End Function

    Public Shared Function ReadKey() As String
        Try
            Using key As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_KEY)
                If key IsNot Nothing Then
                    Dim value As Object = key.GetValue(REG_VALUE)
                    If value IsNot Nothing Then
                        Return value.ToString()
                    End If
                End If
            End Using
            Return Nothing
        Catch ex As Exception
            Return Nothing ' Trả về Nothing nếu có lỗi xảy ra
        End Try
    End Function
End Class
