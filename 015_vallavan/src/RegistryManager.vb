' Stores and reads one string value under a fixed HKEY_CURRENT_USER key, which holds the encrypted
' licence record. WriteKey creates the key if needed and reports success as a Boolean. ReadKey
' returns Nothing when the key or value is absent or the read fails.
Imports Microsoft.Win32

Public Class RegistryManager
    Private Const REG_KEY As String = "SOFTWARE\sxCAD_Premium"
    Private Const REG_VALUE As String = "licenseInfo"

    Public Shared Function WriteKey(value As String) As Boolean
        Try
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_KEY)
                regKey.SetValue(REG_VALUE, value)
            End Using

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function ReadKey() As String
        Try
            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_KEY)
                If regKey IsNot Nothing Then
                    Dim xmlObject As Object = regKey.GetValue(REG_VALUE)

                    If xmlObject IsNot Nothing Then

                        Return xmlObject.ToString()
                    End If
                End If
            End Using

            Return Nothing
        Catch ex As Exception

            Return Nothing
        End Try
    End Function
End Class
