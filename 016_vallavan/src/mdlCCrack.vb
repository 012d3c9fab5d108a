' Verifies that the running assembly matches a stored fingerprint. CheckTamper hashes the
' executing DLL with SHA-256 and decrypts the expected value from Data\~sys_data.sxkey with
' AES-CBC and PKCS7 padding, then compares the two strings. HashFilePath builds that path beside
' the assembly, and NormalizeKey fits the key and IV strings to 32 and 16 bytes. Any failure along
' the way becomes a False result.
Imports System
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports Autodesk.AutoCAD.Runtime
Imports System.Security.Cryptography

Module mdlCCrack

    Private ReadOnly AES_KEY As String = "YOUR_AES_KEY_HERE"
    Private ReadOnly AES_IV As String = "YOUR_AES_IV_HERE"

    ' ✅ Hàm mồi kích hoạt Import AutoCAD (duy trì tính năng)
    Public Sub A1B2C3()
        ' Module chính, không cần logic gì ở đây
    End Sub

    ' --- TẠO ĐƯỜNG DẪN FILE HASH ---
    Private Function HashFilePath() As String
        Dim folder As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        If Not Directory.Exists(folder & "\Data") Then Directory.CreateDirectory(folder & "\Data")
        Return folder & "\Data\~sys_data.sxkey"
    End Function

    ' --- KIỂM TRA TOÀN VẸN MÃ NGUỒN ---
    Public Function CheckTamper() As Boolean
        Try
            ' HashFilePath may create the Data folder but never the key file itself, so on a fresh
            ' folder this returns False before any hashing is done.
            If Not File.Exists(HashFilePath()) Then Return False

            Dim dllPath = Reflection.Assembly.GetExecutingAssembly().Location
            Dim expected = ComputeHash(dllPath)
            ' The decrypted plaintext must equal the hex digest character for character, including
            ' lowercase and with no trailing newline, since string = compares ordinally under the
            ' default Option Compare Binary.
            Dim actual = AESDecrypt(File.ReadAllText(HashFilePath()))

            Return expected = actual
        Catch
            Return False
        End Try
    End Function

    ' --- TÍNH HASH SHA256 RA CHUỖI HEX ---
    Private Function ComputeHash(filePath As String) As String
        Using hasher As SHA256 = SHA256.Create()
            Using stream = File.OpenRead(filePath)
                Dim hash = hasher.ComputeHash(stream)
                ' BitConverter writes dash-separated uppercase byte pairs, so stripping the dashes
                ' and lowercasing gives 64 hex characters for the 32-byte digest.
                Return BitConverter.ToString(hash).Replace("-", "").ToLower()
            End Using
        End Using
    End Function

    ' --- GIẢI MÃ AES256 ---
    Private Function AESDecrypt(cipherText As String) As String
        Dim keyBytes As Byte() = NormalizeKey(AES_KEY, 32)
        Dim ivBytes As Byte() = NormalizeKey(AES_IV, 16)

        Using aesAlg As Aes = Aes.Create()
            aesAlg.Key = keyBytes
            aesAlg.IV = ivBytes
            aesAlg.Mode = CipherMode.CBC
            aesAlg.Padding = PaddingMode.PKCS7

            Using decryptor = aesAlg.CreateDecryptor()
                Dim inputBytes = Convert.FromBase64String(cipherText)
                ' A wrong key or IV, or corrupted ciphertext, usually fails during padding removal
                ' with a CryptographicException, and bad Base64 throws FormatException;
                ' CheckTamper's catch turns either into False.
                Dim resultBytes = decryptor.TransformFinalBlock(inputBytes, 0, inputBytes.Length)
                Return Encoding.UTF8.GetString(resultBytes)
            End Using
        End Using
    End Function

    ' 🔁 Cắt hoặc đệm key/IV đủ chiều dài cần thiết
    Private Function NormalizeKey(key As String, length As Integer) As Byte()
        Dim bytes = Encoding.UTF8.GetBytes(key)
        ' Shorter input is zero-padded by Array.Resize and longer input is truncated, e.g. a
        ' 20-byte UTF-8 key becomes 32 bytes ending in 12 zeros, while a 40-byte key keeps its
        ' first 32.
        If bytes.Length < length Then
            Array.Resize(bytes, length)
        ElseIf bytes.Length > length Then
            bytes = bytes.Take(length).ToArray()
        End If
        Return bytes
    End Function

End Module
