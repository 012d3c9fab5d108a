' Provides shared helpers: symmetric string encryption and decryption keyed by a passphrase, an
' MD5 hex digest, a list of active network adapter addresses, and a status enumeration.
' AES_Encrypt and AES_Decrypt derive their 32-byte key in the same way, so text is recovered only
' with the passphrase used to encrypt it. MD55 builds on encryptData. The password form decrypts
' its connection string through AES_Decrypt.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.NetworkInformation

Module AESHelper
    ''' <summary>
    ''' Members have explicit values 0 to 4, so a stored or compared number maps to the same member.
    ''' </summary>
    Public Enum TRANGTHAI
        CHUA_DANGNHAP = 0
        HETHAN_SUDUNG = 1
        TAIKHOAN_DANG_DANGNHAP_MAYKHAC = 2
        TAIKHOAN_CHUA_ACTIVE = 3
        OK = 4
    End Enum
    Public Function AES_Encrypt(input As String, pass As String) As String
        Dim AES As Rijndael = New RijndaelManaged
        Dim md5 = New MD5CryptoServiceProvider
        Dim encrypted As String = ""
        Try
            ' Builds a 32-byte key from the 16-byte MD5 hash of the passphrase. The hash fills
            ' slots 0 to 15, then is copied again starting at slot 15. Slot 15 ends up holding
            ' hash byte 0, and slot 31 keeps its default.
            Dim byteHash(31) As Byte
            Dim byteHash_ As Byte() = md5.ComputeHash(Encoding.ASCII.GetBytes(pass))
            Array.Copy(byteHash_, 0, byteHash, 0, 16)
            Array.Copy(byteHash_, 0, byteHash, 15, 16)
            AES.Key = byteHash
            AES.Mode = CipherMode.ECB
            Dim DESEncrypter = AES.CreateEncryptor
            Dim Buffer = Encoding.UTF8.GetBytes(input)
            ' Returns the ciphertext as Base64. On any exception the empty Catch falls through,
            ' and the function returns Nothing.
            encrypted = Convert.ToBase64String(DESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return encrypted
        Catch ex As Exception

        End Try
    End Function

    Public Function AES_Decrypt(input As String, pass As String) As String
        Dim AES As Rijndael = New RijndaelManaged
        Dim md5 = New MD5CryptoServiceProvider
        Dim decrypted As String = ""
        Try
            Dim byteHash(31) As Byte
            Dim byteHash_ As Byte() = md5.ComputeHash(Encoding.ASCII.GetBytes(pass))
            Array.Copy(byteHash_, 0, byteHash, 0, 16)
            Array.Copy(byteHash_, 0, byteHash, 15, 16)
            AES.Key = byteHash
            AES.Mode = CipherMode.ECB
            Dim DESDecrypter As ICryptoTransform = AES.CreateDecryptor
            ' Input must be Base64 produced by AES_Encrypt with the same passphrase. Bad Base64, a
            ' different passphrase or a padding failure reaches the empty Catch, and the result is
            ' Nothing.
            Dim Buffer As Byte() = Convert.FromBase64String(input)
            decrypted = Encoding.UTF8.GetString(DESDecrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return decrypted
        Catch ex As Exception

        End Try
    End Function

    Public Function encryptData(ByVal data As String) As Byte()

        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim value() As Byte
        Dim encoding As New System.Text.UTF8Encoding
        ' Hashes the UTF-8 bytes of the text. The key derivation above reads the passphrase as
        ' ASCII instead, so non-ASCII text hashes differently in the two places.
        value = md5.ComputeHash(encoding.GetBytes(data))

        Return value
    End Function

    Public Function MD55(ByVal data As String) As String
        Dim md5 As Byte() = encryptData(data)
        ' Turns the 16 hash bytes into 32 lowercase hex characters. For example, "AB-01-..."
        ' becomes "ab01...".
        Return BitConverter.ToString(md5).Replace("-", "").ToLower()
    End Function

    Public Function GetAllMacAddresses() As String
        Dim sMacAddresses As New StringBuilder

        Dim adapters = NetworkInterface.GetAllNetworkInterfaces()
        For Each item In adapters
            ' Keeps only adapters that are up. It then skips two fixed addresses, any address
            ' containing fourteen zeros, and any empty address.
            If item.OperationalStatus = OperationalStatus.Up AndAlso item.GetPhysicalAddress IsNot Nothing Then
                If (item.GetPhysicalAddress.ToString().Contains("005056C00001") Or item.GetPhysicalAddress.ToString.Contains("005056C00008")) Then
                    Continue For
                Else
                    If Not item.GetPhysicalAddress.ToString.Contains("00000000000000") And Not String.IsNullOrEmpty(item.GetPhysicalAddress.ToString) Then
                        ' Joins the addresses with "|" in enumeration order, for example
                        ' "A1B2C3D4E5F6|112233445566".
                        sMacAddresses.Append(item.GetPhysicalAddress.ToString)
                        sMacAddresses.Append("|")
                    End If

                End If
            End If
        Next

        ' Drops the trailing separator. When no adapter qualifies, the result is an empty string.
        If sMacAddresses.Length > 0 Then
            ' remove "|" at the end
            sMacAddresses.Length -= 1
        End If

        Return sMacAddresses.ToString
    End Function
End Module
