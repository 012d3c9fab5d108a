' Hashes text with MD5, either as raw bytes or as a lowercase hex string, defines a status
' enumeration, and builds a pipe-separated list of the physical addresses of active network
' adapters; MD55 gets its bytes from encryptData.
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text
Public Module AESHelper
    ''' <summary>
    ''' Encodes the string as UTF-8 and returns its 16-byte MD5 hash.
    ''' </summary>
    Public Function encryptData(ByVal data As [String]) As Byte()
        Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
        Dim dataMd5() As Byte
        Dim ByteSourceText() As Byte
        ByteSourceText = New UTF8Encoding().GetBytes(data)
        dataMd5 = md5.ComputeHash(ByteSourceText)
        Return dataMd5
    End Function
    Public Function MD55(ByVal data As [String]) As [String]
        ' BitConverter yields text like "AB-01"; removing the dashes and lowering the case gives
        ' "ab01", so the result is always 32 lowercase hex characters.
        Return BitConverter.ToString(encryptData(data)).Replace("-", "").ToLower
    End Function
    Public Enum TRANGTHAI As Integer
        CHUA_DANGNHAP = 0
        HETHAN_SUDUNG = 1
        TAIKHOAN_DANG_DANGNHAP_MAYKHAC = 2
        TAIKHOAN_CHUA_ACTIVE = 3
        OK = 4
    End Enum

    Public Function GetAllMacAddresses() As String
        Dim macAddresses As New StringBuilder()

        Dim nics As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()

        For Each adapter As NetworkInterface In nics
            If adapter.OperationalStatus = OperationalStatus.Up AndAlso adapter.GetPhysicalAddress() IsNot Nothing Then
                ' Check if the physical address contains MAC
                If adapter.GetPhysicalAddress().ToString().Contains("005056C00001") Or
                  adapter.GetPhysicalAddress().ToString().Contains("005056C00008") Then
                    ' Adapters whose address contains either listed value are left out of the
                    ' result.
                    Continue For
                End If
                ' Addresses containing a run of zeros, or empty ones, are also excluded.
                If Not adapter.GetPhysicalAddress().ToString().Contains("00000000000000") And Not String.IsNullOrEmpty(adapter.GetPhysicalAddress.ToString) Then
                    macAddresses.Append(adapter.GetPhysicalAddress().ToString())
                    macAddresses.Append("|")
                End If
            End If
        Next

        If macAddresses.Length > 0 Then
            ' Drops the trailing separator, so "A|B|" becomes "A|B"; if no adapter matches, the
            ' result is an empty string.
            macAddresses.Length -= 1
        End If

        Return macAddresses.ToString()
    End Function
End Module
