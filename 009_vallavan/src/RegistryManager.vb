' Stores and reads one string value under a fixed subkey of HKEY_CURRENT_USER, which holds the
' encrypted licence cache. Both methods report failure instead of throwing.
Imports Microsoft.Win32

Public Class RegistryManager
    Private Const REG_KEY As String = "SOFTWARE\sxCAD_Premium"
    Private Const REG_VALUE As String = "licenseInfo"

    Public Shared Function WriteKey(ByVal value As String) As Boolean
        Try
            ' CreateSubKey opens the subkey or creates it, so the first write needs no setup.
            Using o As RegistryKey = Registry.CurrentUser.CreateSubKey(REG_KEY)
                o.SetValue(REG_VALUE, value)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function ReadKey() As String
        Try
            Using o As RegistryKey = Registry.CurrentUser.OpenSubKey(REG_KEY)
                If o IsNot Nothing Then
                    Dim result As Object = o.GetValue(REG_VALUE)
                    If Not result Is Nothing Then Return result.ToString
                End If
            End Using
            ' Nothing means no cached value, whether the subkey or the value is missing or reading
            ' failed.
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
