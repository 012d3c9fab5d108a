' Binds a license to this machine and checks it against a remote list or a local registry copy. A
' machine fingerprint is built once from each disk serial joined to the CPU ID, and two
' fingerprints match when they share any part. Server files hold one record per line; records are
' serialized to XML, AES-encrypted with MY_KEY and Base64-encoded, and the same steps in reverse
' read them back. With no internet, the registry copy written after a successful online check is
' used instead, so one online check must succeed first.
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports System.IO
Imports System.Management
Imports System.Net
Imports System.Net.Mail

Module MyHelpers
    Public Const MY_KEY As String = "YOUR_ENCRYPTION_KEY"
    Public PC_NAME As String = Environment.MachineName
    Public URL_KEY1 As String = "http://license.example/sxcad/active/key1.txt"
    Public URL_KEY2 As String = "http://license.example/sxcad/active/lic_key/key2.txt"
    Public URL_SAVE As String = "http://license.example/sxcad/active/lic_key/key2.php"
    ''' <summary>
    ''' Computed once when the module is first used; with two disks it looks like S1++C|S2++C, and
    ''' every comparison below splits it on the pipe.
    ''' </summary>
    Public HDD_SERIAL As String = GetHDDFromString(GetHddSerialNumbers())

    'Hàm này để xác định xem máy tính có internet hay ko. Có : sẽ kiểm tra online. Ko có : dùm luôn key trong registry
    Public Function CheckLicenseOnlineAndOffline() As Boolean
        Try
            ' Offline path: the registry copy is decrypted and accepted if any of its stored
            ' fingerprint parts matches this machine; a record that fails to decrypt or parse ends
            ' in an exception, which the Catch turns into a message box and a False return.
            If Not MyHelpers.CheckInternetConnection() Then
                Dim json_encrypt As String = RegistryManager.ReadKey()
                ' No stored copy means no offline license.
                If json_encrypt Is Nothing Then Return False
                Dim json_decrypt As String = MyHelpers.AES_Decrypt(json_encrypt, MY_KEY)
                Dim objLicense As ItemLicense = DeserializeXmlStringToObject(Of ItemLicense)(json_decrypt)
                Dim strHDD As String = objLicense.HDD
                Dim isvalid As Boolean = MyHelpers.CompareTwoHDDSerial(strHDD, HDD_SERIAL)
                Return isvalid
            End If
            Dim l As LicenseStatus = MyHelpers.CheckLicenseFromServer()
            If l.IsValid Then
                ' Only the first successful online check writes the registry; later checks leave
                ' the stored copy unchanged even if the server record differs.
                Dim strFromRegistry As String = RegistryManager.ReadKey()
                'Chưa có lưu vào Reg
                If strFromRegistry Is Nothing Then
                    'Save to registry
                    Dim json_plaint As String = MyHelpers.SerializeObjectToXmlString(l.License)
                    Dim json_encrypt As String = MyHelpers.AES_Encrypt(json_plaint, MY_KEY)
                    RegistryManager.WriteKey(json_encrypt)
                End If
            End If
            Return l.IsValid
        Catch ex As Exception
            System.Windows.MessageBox.Show(ex.Message)
        End Try
    End Function
    
    Public Function CompareTwoHDDSerial(ByVal strhdd1 As String, ByVal strhdd2 As String) As Boolean
        ' Example: stored A++C|B++C and current B++C match on B++C; matching is exact and
        ' case-sensitive, and an empty string on either side yields no parts and so False.
        Dim arrhdd1 As String() = strhdd1.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        Dim arrhdd2 As String() = strhdd2.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        For Each s As String In arrhdd1
            For Each s1 As String In arrhdd2
                If s = s1 Then Return True
            Next
        Next
        Return False
    End Function
    
    Public Function CheckLicenseFromServer() As LicenseStatus
        Return MyHelpers.CheckLicenseOnlineForLogin(HDD_SERIAL)
    End Function
     
    
    'Hàm này để kiểm tra login
    Public Function CheckLicenseOnlineForLogin(ByVal serialHDD As String) As LicenseStatus
        Dim allkeys As List(Of ItemLicense) = GetAllLicenseFromServer()
        'Kiểm tra xem trong file 2 có tồn tại cái key này ko
        Dim l0 As New LicenseStatus
        ' Returns the first server record, in file order, that shares any fingerprint part with
        ' serialHDD, with License set; otherwise IsValid stays False and License stays Nothing.
        l0.IsValid = False
        For Each l1 As ItemLicense In allkeys
            Dim ser As String = l1.HDD
            Dim ls As String() = ser.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            Dim ls1 As String() = serialHDD.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            For Each hdd1 As String In ls
                For Each hdd2 As String In ls1
                    If hdd1 = hdd2 Then
                        l0.IsValid = True
                        l0.License = l1
                        Return l0
                    End If
                Next
            Next
        Next
        Return l0
    End Function
    
    'Hàm này để kiểm tra register
    Public Function CheckLicenseOnlineForRegister(ByVal key As String) As LicenseStatus
        Dim allkeys As List(Of ItemLicense) = GetAllLicenseFromServer()
        'Kiểm tra xem trong file 2 có tồn tại cái key này ko
        Dim isExisted As Boolean = allkeys.Any(Function(x) x.SERIAL_KEY = key)
        Dim l1 As New LicenseStatus
        If isExisted Then
            ' If the key appears more than once, only its first record is checked.
            Dim item As ItemLicense = allkeys.Where(Function(x) x.SERIAL_KEY = key).FirstOrDefault()
            Dim ser As String = item.HDD
            Dim ls As String() = ser.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            Dim ls1 As String() = HDD_SERIAL.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            For Each hdd1 As String In ls
                For Each hdd2 As String In ls1
                    If hdd1 = hdd2 Then
                        l1.IsValid = True
                        Return l1
                    End If
                Next
            Next
            l1.IsValid = False
            l1.License = item
            Return l1
        End If
        l1.IsValid = True
        Return l1
    End Function
    
    Public Function GetAllLicenseFromServer() As List(Of ItemLicense)
        Dim allkeys As New List(Of ItemLicense)
        Dim allContent As String = GetDataKey2()
        If allContent.Length = 0 Then Return allkeys
        ' Splitting on both CR and LF with empty entries removed handles either line-ending style;
        ' each line is decrypted and parsed on its own, and lines that parse to Nothing are
        ' skipped.
        Dim sp As String() = allContent.Split(New String() {ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
        For Each s As String In sp
            If s Is Nothing Then Continue For
            Dim st As String = AES_Decrypt(s, MY_KEY)
            Dim l As ItemLicense = DeserializeXmlStringToObject(Of ItemLicense)(st)
            If l IsNot Nothing Then allkeys.Add(l)
        Next
        ' In VB a string compared with Nothing is treated as empty, so this drops records whose ID
        ' is null or empty.
        Return allkeys.Where(Function(x) x.ID <> Nothing).ToList()
    End Function
    
    Public Function SaveLicenseKeyToServer(ByVal key As ItemLicense) As Boolean
        Dim strContent As String = SerializeObjectToXmlString(key)
        Dim strEncrypt As String = AES_Encrypt(strContent, MY_KEY)
        Dim dict As New Dictionary(Of String, String)
        dict.Add("w", strEncrypt)
        ' The encrypted XML is posted as form field w; any response containing OK anywhere counts
        ' as saved.
        Dim N As String = PostFormData(URL_SAVE, dict)
        If N.Contains("OK") Then
            Return True
        End If
        Return False
    End Function
    
    Public Function PostFormData(ByVal url As String, ByVal formData As Dictionary(Of String, String)) As String
        Using client As New System.Net.WebClient()
            Dim reqString As New System.Collections.Specialized.NameValueCollection()
            For Each key As KeyValuePair(Of String, String) In formData
                reqString.Add(key.Key, key.Value)
            Next
            ' UploadValues sends the pairs as a URL-encoded form body and returns the raw response
            ' bytes, decoded here as UTF-8.
            Dim respArray As Byte() = client.UploadValues(url, "POST", reqString)
            Dim str As String = System.Text.Encoding.UTF8.GetString(respArray)
            Return str
        End Using
    End Function
    
    Public Function CheckKeyHasExistedServer(ByVal key As String) As Boolean
        Dim content As String = GetDataKey1()
        If String.IsNullOrEmpty(content) Then Return False
        Dim sps As String() = content.Split(New String() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        Dim lstString As New List(Of String)
        For Each s As String In sps
            ' Every pipe is removed and the line trimmed, which also strips a trailing CR, so a
            ' line K| matches key K; the key must then equal a whole line exactly.
            lstString.Add(s.Replace("|", "").Trim())
        Next
        Return lstString.Any(Function(x) x = key)
    End Function
    
    Public Function GetDataKey1() As String
        Return ReadTextFromUrl(URL_KEY1)
    End Function
    Public Function GetDataKey2() As String
        Return ReadTextFromUrl(URL_KEY2)
    End Function
    
    Public Function GetAllPCInfo(ByVal SerialKey As String) As ItemLicense
        ' The constructor supplies a fresh GUID ID, and the hardware fields come from the
        ' module-level values captured at load.
        Dim item As New ItemLicense()
        item.PCNAME = PC_NAME
        item.SERIAL_KEY = SerialKey
        item.HDD = HDD_SERIAL
        item.CREATED_DATE = DateTime.Now
        Return item
    End Function
    
    Public Function ReadTextFromUrl(ByVal url As String) As String
        Dim client = New System.Net.WebClient()
        ' Reads the whole response body as one string; network errors propagate to the caller.
        Dim stream As Stream = client.OpenRead(url)
        Dim reader As New StreamReader(stream)
        Dim content As String = reader.ReadToEnd()
        reader.Close()
        stream.Close()
        Return content
    End Function
    
    
    Public Function ValidateSerialKey(ByVal key As String) As Boolean
        ' Accepts 19 characters split into exactly four dash-separated parts, as in four groups of
        ' four (4 × 4 + 3 dashes = 19); group lengths and characters are not checked.
        If key.Length <> 19 Then
            Return False
        End If
        Dim sp As String() = key.Split(New Char() {"-"c})
        If sp.Length <> 4 Then
            Return False
        End If
        Return True
    End Function
    
    Public Function SerializeObjectToXmlString(ByVal obj As Object) As String
        ' Uses the runtime type of obj, so obj must not be Nothing; XML written through a
        ' StringWriter carries a utf-16 declaration.
        Dim serializer As New XmlSerializer(obj.GetType())
        Dim xmlString As New StringWriter
        serializer.Serialize(xmlString, obj)
        Return xmlString.ToString
    End Function
    Public Function DeserializeXmlStringToObject(Of T As Class)(ByVal xmlString As String) As T
        Dim serializer As New XmlSerializer(GetType(T))
        Using reader As New StringReader(xmlString)
            Try
                ' Any parse failure returns Nothing instead of throwing, so callers receive
                ' Nothing for malformed XML.
                Return DirectCast(serializer.Deserialize(reader), T)
            Catch ex As Exception
                Return Nothing
            End Try
        End Using
    End Function
    
    ''' <summary>
    ''' CPU ID
    ''' </summary>
    Public Function GetCpuId() As String
        Dim processorQuery As New System.Management.ManagementObjectSearcher("SELECT ProcessorID FROM Win32_Processor")
        Dim processorId As String = ""
        ' With several processors the ID of the last one enumerated is kept; with none the result
        ' stays empty.
        For Each obj As ManagementObject In processorQuery.Get()
            processorId = obj("ProcessorID").ToString()
        Next
        Return processorId
    End Function
    
    ''' <summary>
    ''' Hàm này do có thể có nhiều ổ HDD nên sẽ ghép lại chuỗi
    ''' </summary>
    Public Function GetHDDFromString(ByVal listSerialHDD As List(Of String)) As String
        Return String.Join("|", listSerialHDD.ToArray())
    End Function
    
    Public Function GetHddSerialNumbers() As List(Of String)
        Dim CPUID As String = GetCpuId()
        Dim result As New List(Of String)
        Try
            Dim diskQuery As New SelectQuery("Win32_DiskDrive")
            Dim diskSearcher As New ManagementObjectSearcher(diskQuery)
            Dim diskCollection As ManagementObjectCollection = diskSearcher.Get()
            For Each disk As ManagementObject In diskCollection
                ' Each disk entry becomes serial++CPUID, tying every fingerprint part to both the
                ' disk and the processor.
                Dim hdd As String = disk("SerialNumber").ToString().Trim() & "++" & CPUID
                result.Add(hdd)
            Next
        Catch ex As Exception
            ' Any WMI failure switches to the wmic command, whose entries are bare disk serials
            ' without the ++CPUID suffix.
            Return GetAllHDDSerialNumbersFromCMD()
        End Try
        Return result
    End Function
    
    
    Public Function GetAllHDDSerialNumbersFromCMD() As List(Of String)
        Dim serialNumbers As New List(Of String)
        Try
            Dim cmdStartInfo As New ProcessStartInfo()
            cmdStartInfo.FileName = "wmic"
            cmdStartInfo.Arguments = "diskdrive get SerialNumber"
            cmdStartInfo.RedirectStandardOutput = True
            cmdStartInfo.UseShellExecute = False
            cmdStartInfo.CreateNoWindow = True
            Dim cmdProcess As Process = Process.Start(cmdStartInfo)
            Dim output As String = cmdProcess.StandardOutput.ReadToEnd()
            Dim lines() As String = output.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            ' Starting at 1 skips the SerialNumber header; splitting on CR and LF characters with
            ' empties removed leaves one line per disk.
            For i As Integer = 1 To lines.Length - 1
                Dim serialNumber As String = lines(i).Trim()
                serialNumbers.Add(serialNumber)
            Next
        Catch ex As Exception
            ' On failure the list gathered so far, possibly empty, is returned.
            Console.WriteLine("Đã cố gắng ko lấy được An error occurred while retrieving HDD serial numbers: " & ex.Message)
        End Try
        Return serialNumbers
    End Function
    
    
    Private Function CheckInternetConnection() As Boolean
        Dim myUri As New Uri("http://www.google.com")
        Dim myWebRequest As WebRequest = WebRequest.Create(myUri)
        ' Any exception, including exceeding this 1500 ms timeout, counts as no connection.
        myWebRequest.Timeout = 1500
        Dim myWebResponse As WebResponse
        Try
            myWebResponse = myWebRequest.GetResponse()
            myWebResponse.Close()
            myWebRequest = Nothing
            Return (True)
        Catch e As Exception
            myWebRequest = Nothing
            Return (False)
        End Try
    End Function
    
    Public Function AES_Encrypt(ByVal input As String, Optional ByVal pass As String = MY_KEY) As String
        Dim AES As New RijndaelManaged
        Dim Hash_AES As New MD5CryptoServiceProvider
        Dim encrypted As String = ""
        Try
            ' The 16-byte MD5 of pass is copied to bytes 0–15, then again to bytes 15–30, so byte
            ' 15 ends as the hash's first byte and byte 31 stays zero; the 32-byte key gives
            ' AES-256 in ECB mode with the default PKCS7 padding.
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            AES.Key = hash
            AES.Mode = CipherMode.ECB
            Dim DESEncrypter As ICryptoTransform = AES.CreateEncryptor
            Dim Buffer As Byte() = System.Text.ASCIIEncoding.UTF8.GetBytes(input)
            ' The result is Base64 of the cipher bytes; on any error Nothing is returned instead.
            encrypted = Convert.ToBase64String(DESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return encrypted
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
   
    Public Function AES_Decrypt(ByVal input As String, Optional ByVal pass As String = MY_KEY) As String
        Dim AES As New RijndaelManaged
        Dim Hash_AES As New MD5CryptoServiceProvider
        Dim decrypted As String = ""
        Try
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            AES.Key = hash
            AES.Mode = CipherMode.ECB
            Dim DESDecrypter As ICryptoTransform = AES.CreateDecryptor
            ' Must use the same pass as AES_Encrypt; bad Base64, a wrong key or bad padding makes
            ' this return Nothing.
            Dim Buffer As Byte() = Convert.FromBase64String(input)
            decrypted = System.Text.ASCIIEncoding.UTF8.GetString(DESDecrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            Return decrypted
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Module
