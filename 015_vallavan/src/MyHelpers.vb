' Licenses the application to a machine fingerprint built from disk serial numbers and the CPU ID.
' The fingerprint is checked either against a server list or against an encrypted registry copy.
' HDD_SERIAL is computed once, when the module is first used, through WMI (or the wmic command as
' a fallback) before any check runs. Online checks download a text file of AES-encrypted XML
' licence records, decrypt and deserialize each one into ItemLicense, then match pipe-separated
' fingerprint entries; registration posts a newly encrypted record back. Offline checks decrypt
' the record stored through RegistryManager, which the online path writes the first time a check
' succeeds.
Imports System.IO
Imports System.Management
Imports System.Net
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Serialization
Friend Module MyHelpers
    ''' <summary>
    ''' Default passphrase for AES_Encrypt and AES_Decrypt; a record written with one passphrase can
    ''' only be read back with the same one.
    ''' </summary>
    Public Const MY_KEY As String = "YOUR_LICENSE_PASSPHRASE"
    Public PC_NAME As String = System.Environment.MachineName
    Public URL_KEY1 As String = "http://www.license-host.example/sxcad/active/key1.txt"
    Public URL_KEY2 As String = "http://license-host.example/sxcad/active/lic_key/key2.txt"
    Public URL_SAVE As String = "http://license-host.example/sxcad/active/lic_key/key2.php"
    ''' <summary>
    ''' Format is "serial++cpuid" for each disk, joined by "|", e.g. "S1++C|S2++C", or "UNKNOWN_HDD"
    ''' if building it throws.
    ''' </summary>
    Public HDD_SERIAL As String = GetHddSerialSafe()

    ''' <summary>
    ''' Returns True when this machine is licensed: with no connection it relies on the registry
    ''' copy, and with a connection it trusts the server's reply. Any exception shows its message
    ''' and leaves the function with the Boolean default False.
    ''' </summary>
    Public Function CheckLicenseOnlineAndOffline() As Boolean
        Try
            If Not CheckInternetConnection() Then
                'KO CS MẠNG
                Dim sRes As String = RegistryManager.ReadKey()
                ' No stored record means the machine was never validated online, so offline use is
                ' refused.
                If sRes Is Nothing Then
                    Return False
                End If
                Dim plain As String = AES_Decrypt(input:=sRes, pass:=MY_KEY)
                Dim lic As ItemLicense = DeserializeXmlStringToObject(Of ItemLicense)(plain)
                Dim hdd As String = lic.HDD
                ' The stored HDD list and the current fingerprint need only one entry in common,
                ' so adding or swapping one disk still passes.
                Dim ssHdd As Boolean = CompareTwoHDDSerial(hdd, MyHelpers.HDD_SERIAL)
                Return ssHdd
            Else
                ' The server is asked with the current fingerprint; a Message of "200" counts as
                ' valid and anything else as invalid.
                Dim res As LicenseStatus = APIHelper.SendPostRequestWithFallback(Of LicenseStatus)("/checkLicenseFromServer", New ItemPost(Of String)(HDD_SERIAL))
                If res.Message = "200" Then
                    'get from registry
                    Dim sRes As String = RegistryManager.ReadKey()
                    ' The registry copy is written only when none exists, which gives the offline
                    ' branch something to check later; an existing copy is left unchanged.
                    If sRes Is Nothing Then
                        ''TẠO MỚI
                        Dim xml As String = SerializeObjectToXmlString(res.License)
                        Dim eXml As String = AES_Encrypt(xml, MY_KEY)
                        RegistryManager.WriteKey(eXml)
                    End If
                End If
                Return res.Message = "200"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Splits both pipe-separated fingerprints and returns True on the first exact, case-sensitive
    ''' match between any pair of entries, e.g. "A++C|B++C" against "B++C" gives True; empty
    ''' segments are dropped, so two empty strings give False.
    ''' </summary>
    Public Function CompareTwoHDDSerial(strhdd1 As String, strhdd2 As String) As Boolean
        ' Tách chuỗi thành các chuỗi HDD
        Dim arr1 As String() = strhdd1.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        Dim arr2 As String() = strhdd2.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)

        ' So sánh các phần tử
        For Each item1 As String In arr1
            For Each item2 As String In arr2
                If item1 = item2 Then
                    Return True
                End If
            Next
        Next

        Return False
    End Function
    ''' <summary>
    ''' Joins each licence's HDD field with "|"; an empty list gives an empty string.
    ''' </summary>
    Public Function GetConcatenatedHDDs(licenses As List(Of ItemLicense)) As String
        ' Tạo một danh sách để lưu trữ giá trị HDD
        Dim hddList As New List(Of String)()

        ' Lấy giá trị HDD từ mỗi ItemLicense và thêm vào danh sách
        For Each license As ItemLicense In licenses
            hddList.Add(license.HDD)
        Next

        ' Nối các giá trị HDD bằng ký tự phân cách "|"
        Dim concatenatedHDDs As String = String.Join("|", hddList.ToArray())

        ' Trả về giá trị đã nối
        Return concatenatedHDDs
    End Function
    Public Function CheckLicenseFromServer() As LicenseStatus
        Return CheckLicenseOnlineForLogin(HDD_SERIAL)
    End Function
    ''' <summary>
    ''' Scans server licences in download order and returns the first one whose HDD entries share an
    ''' entry with serialHDD, with IsValid True and License set; with no match IsValid stays False
    ''' and License is not set.
    ''' </summary>
    Public Function CheckLicenseOnlineForLogin(serialHDD As String) As LicenseStatus
        Dim licenses As List(Of ItemLicense) = GetAllLicenseFromServer()
        Dim ls As New LicenseStatus() With {
            .IsValid = False
        }
        Dim concatenatedHDDs As String = GetConcatenatedHDDs(licenses)

        For Each item As ItemLicense In licenses
            ' Tách chuỗi thành các chuỗi HDD
            Dim itemArr As String() = item.HDD.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            Dim serialHDDArr As String() = serialHDD.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)

            ' So sánh các phần tử
            For Each itemHDD As String In itemArr
                For Each serialHDDItem As String In serialHDDArr
                    If itemHDD = serialHDDItem Then
                        ls.IsValid = True
                        ls.License = item
                        Return ls
                    End If

                Next
            Next
        Next

        Return ls
    End Function

    ''' <summary>
    ''' A key absent from the server is reported valid (free to register). A key bound to a licence
    ''' that shares a fingerprint entry with HDD_SERIAL is valid, with License left unset. A key
    ''' bound only to other machines is invalid, with that licence returned in License.
    ''' </summary>
    Public Function CheckLicenseOnlineForRegister(key As String) As LicenseStatus
        Dim check As Boolean
        Dim lics As List(Of ItemLicense) = GetAllLicenseFromServer()
        check = lics.Any(Function(x) x.SERIAL_KEY = key)
        Dim ls As New LicenseStatus()
        If check Then
            ' If several records carry the key, only the first one is compared.
            Dim lic As ItemLicense = lics.Where(Function(x) x.SERIAL_KEY = key).FirstOrDefault
            ' Tách chuỗi thành các chuỗi HDD
            Dim hdding As String = lic.HDD
            Dim itemArr As String() = hdding.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
            Dim serialHDDArr As String() = MyHelpers.HDD_SERIAL.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)

            ' So sánh các phần tử
            For Each itemHDD As String In itemArr
                For Each serialHDDItem As String In serialHDDArr
                    If itemHDD = serialHDDItem Then
                        ls.IsValid = True
                        Return ls
                    End If

                Next
            Next
            ls.IsValid = False
            ls.License = lic
            Return ls
        Else
            ls.IsValid = True
            Return ls
        End If
    End Function

    ''' <summary>
    ''' Downloads the key2 list, where each non-empty line is one AES-encrypted XML ItemLicense.
    ''' </summary>
    Public Function GetAllLicenseFromServer() As List(Of ItemLicense)
        Dim lics As New List(Of ItemLicense)
        Dim dlics As String = GetDataKey2()
        If dlics.Length = 0 Then
            Return lics
        End If
        ' Splitting on both LF and CR with empty entries removed also handles CRLF text.
        Dim dlicsArr As String() = dlics.Split(New String() {vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        For Each l As String In dlicsArr
            If l Is Nothing Then
                Continue For
            End If
            'decrypt
            Dim decrypted As String = AES_Decrypt(l, MY_KEY)
            'deserialize
            Dim license As ItemLicense = DeserializeXmlStringToObject(Of ItemLicense)(decrypted)
            ' Lines whose decrypted text is not valid ItemLicense XML deserialize to Nothing and
            ' are skipped.
            If license IsNot Nothing Then
                lics.Add(license)
            End If
        Next
        ' Records whose ID equals Nothing, meaning the default value for its type, are dropped as
        ' well.
        Return lics.Where(Function(x) x.ID <> Nothing).ToList()
    End Function
    ''' <summary>
    ''' Serializes and encrypts the licence in the same format GetAllLicenseFromServer reads, posts
    ''' it as form field "w", and counts any response containing "OK" as success.
    ''' </summary>
    Public Function SaveLicenseKeyToServer(key As ItemLicense) As Boolean
        Dim xml As String = SerializeObjectToXmlString(key)
        Dim eXml As String = AES_Encrypt(xml, MY_KEY)
        Dim formData As New Dictionary(Of String, String)()
        formData.Add("w", eXml)
        Dim response As String = PostFormData(URL_SAVE, formData)
        If response.Contains("OK") Then
            Return True
        Else

            Return False
        End If
    End Function
    ''' <summary>
    ''' Sends the pairs as a URL-encoded form POST and decodes the reply body as UTF-8; network and
    ''' HTTP errors reach the caller.
    ''' </summary>
    Public Function PostFormData(url As String, formData As Dictionary(Of String, String)) As String
        Using client As New WebClient()
            Dim data As New Specialized.NameValueCollection()

            For Each item As KeyValuePair(Of String, String) In formData
                data.Add(item.Key, item.Value)
            Next

            Dim responseBytes As Byte() = client.UploadValues(url, "POST", data)
            Dim response As String = Encoding.UTF8.GetString(responseBytes)

            Return response
        End Using
    End Function

    ''' <summary>
    ''' True when key equals a line of the key1 list after every "|" is removed and the line is
    ''' trimmed, e.g. the line "ABCD-EFGH|" followed by a CR becomes "ABCD-EFGH"; the trim also
    ''' strips the CR left when CRLF text is split on LF only.
    ''' </summary>
    Public Function CheckKeyHasExistedServer(key As String) As Boolean
        Dim checkgk As Boolean
        Dim ds As String = GetDataKey1()
        ' An empty download reports the key as not existing.
        If String.IsNullOrEmpty(ds) Then Return False
        Dim k2 As String() = ds.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim lst As New List(Of String)
        For Each line As String In k2
            lst.Add(line.Replace("|", "").Trim())
        Next
        checkgk = lst.Any(Function(x) (x = key))
        Return checkgk

    End Function
    Public Function GetDataKey1() As String
        Dim s As String = ReadTextFromUrl(URL_KEY1)
        Return s
    End Function

    Public Function GetDataKey2() As String

        Dim s As String = ReadTextFromUrl(URL_KEY2)
        Return s
    End Function

    ''' <summary>
    ''' Builds the licence record for this machine from the module's cached name and fingerprint,
    ''' stamped with local time; ID is not set here.
    ''' </summary>
    Public Function GetAllPCInfo(SerialKey As String) As ItemLicense
        Dim lic As New ItemLicense()
        lic.PCNAME = PC_NAME
        lic.SERIAL_KEY = SerialKey
        lic.HDD = HDD_SERIAL
        lic.CREATED_DATE = DateTime.Now
        Return lic
    End Function

    ''' <summary>
    ''' Returns the whole response body as text; a download error is thrown to the caller, so
    ''' GetDataKey1, GetDataKey2 and their callers see it.
    ''' </summary>
    Public Function ReadTextFromUrl(url As String) As String
        Dim client As New WebClient()
        Using st As Stream = client.OpenRead(url)
            Using reader As New StreamReader(st)
                Dim content As String = reader.ReadToEnd()
                Return content
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Accepts any 19-character string with exactly three dashes, e.g. "ABCD-EFGH-IJKL-MNOP" (4×4 +
    ''' 3 = 19); the length of each group and its characters are not checked.
    ''' </summary>
    Public Function ValidateSerialKey(key As String) As Boolean
        ' Kiểm tra độ dài của chuỗi key
        If key.Length <> 19 Then
            Return False
        End If

        ' Kiểm tra số lượng dấu "-" và chia chuỗi thành các phần
        Dim parts() As String = key.Split("-"c)
        If parts.Length <> 4 Then
            Return False
        End If

        ' Key hợp lệ
        Return True
    End Function
    ''' <summary>
    ''' Uses the runtime type of obj, so obj must not be Nothing; the StringWriter produces XML
    ''' declared as UTF-16.
    ''' </summary>
    Public Function SerializeObjectToXmlString(obj As Object) As String
        ' Khởi tạo XmlSerializer với kiểu đối tượng cần serialize
        Dim serializer As New XmlSerializer(obj.GetType())

        ' Serialize đối tượng thành chuỗi XML
        Dim writer As New StringWriter()
        serializer.Serialize(writer, obj)
        Dim xmlString As String = writer.ToString()

        ' Trả về chuỗi XML sau khi serialize
        Return xmlString
    End Function

    ''' <summary>
    ''' Returns Nothing instead of throwing when the text is not valid XML for T; a Nothing
    ''' xmlString throws from the StringReader constructor, which sits outside that Try.
    ''' </summary>
    Public Function DeserializeXmlStringToObject(Of T As Class)(xmlString As String) As T
        ' Khởi tạo XmlSerializer với kiểu đối tượng cần deserialize
        Dim serializer As New XmlSerializer(GetType(T))

        ' Tạo một StringReader từ chuỗi XML
        Using reader As New StringReader(xmlString)
            Try
                ' Deserialize chuỗi XML thành đối tượng
                Dim obj As T = DirectCast(serializer.Deserialize(reader), T)

                ' Trả về đối tượng đã được deserialize
                Return obj
            Catch ex As Exception
                ' Xử lý ngoại lệ nếu có lỗi trong quá trình deserialize
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Queries WMI for ProcessorID: with several processors the last non-null value wins, with none
    ''' the result is empty, and a WMI failure gives "UNKNOWN_CPU".
    ''' </summary>
    Public Function GetCpuId() As String
        Try
            ' Khởi tạo truy vấn WMI để lấy thông tin về CPU
            Dim searcher As New ManagementObjectSearcher("SELECT ProcessorID FROM Win32_Processor")

            ' Khai báo biến để lưu trữ CPU ID
            Dim cpuId As String = ""

            ' Lặp qua kết quả truy vấn để lấy CPU ID
            For Each mObj As ManagementObject In searcher.Get()
                Dim value As Object = mObj("ProcessorID")
                If value IsNot Nothing Then
                    cpuId = value.ToString()
                End If
            Next

            ' Trả về CPU ID
            Return cpuId
        Catch ex As Exception
            ' Xử lý ngoại lệ nếu có lỗi trong quá trình lấy thông tin
            Return "UNKNOWN_CPU"
        End Try
    End Function
    Public Function GetHDDFromString(listSerialHDD As List(Of String)) As String
        ' Nối chuỗi các mã số serial vào một chuỗi duy nhất
        Return String.Join("|", listSerialHDD.ToArray())
    End Function

    ''' <summary>
    ''' Runs while the module initializes HDD_SERIAL, so a failure yields "UNKNOWN_HDD" instead of
    ''' an exception from the initializer.
    ''' </summary>
    Private Function GetHddSerialSafe() As String
        Try
            Return GetHDDFromString(GetHddSerialNumbers)
        Catch ex As Exception
            Return "UNKNOWN_HDD"
        End Try
    End Function

    ''' <summary>
    ''' Produces one entry per disk: the trimmed SerialNumber (or "UNKNOWN" when it is null), then
    ''' "++", then the CPU ID, e.g. "S1++C". If the WMI query throws, the wmic path is used instead,
    ''' and its entries carry no "++" CPU suffix.
    ''' </summary>
    Public Function GetHddSerialNumbers() As List(Of String)
        Dim serialNumbers As New List(Of String)()
        ' Read once up front, so every disk entry gets the same CPU suffix.
        Dim cpuid As String = GetCpuId()
        Try
            ' Create a selection query
            Dim query As New SelectQuery("Win32_DiskDrive")

            ' Initialize the searcher
            Dim searcher As New ManagementObjectSearcher(query)

            ' Get the collection
            Dim deviceCollection As ManagementObjectCollection = searcher.Get()

            ' Enumerate the results
            For Each device As ManagementObject In deviceCollection
                Dim serial As Object = device("SerialNumber")
                Dim data As String = If(serial?.ToString().Trim(), "UNKNOWN") & "++" & cpuid
                serialNumbers.Add(data)
            Next
            Return serialNumbers
        Catch
            Return GetAllHDDSerialNumbersFromCMD()
        End Try

    End Function

    ''' <summary>
    ''' Runs wmic and reads its standard output to the end; errors are written to the console and
    ''' leave the list empty or partly filled.
    ''' </summary>
    Public Function GetAllHDDSerialNumbersFromCMD() As List(Of String)
        Dim serialNumbers As New List(Of String)()

        Try
            ' Execute a command and get its output
            Dim startInfo As New ProcessStartInfo()
            startInfo.FileName = "wmic"
            startInfo.Arguments = "diskdrive get SerialNumber"
            startInfo.RedirectStandardOutput = True
            startInfo.UseShellExecute = False
            startInfo.CreateNoWindow = True

            Dim proc As Process = Process.Start(startInfo)
            Dim output As String = proc.StandardOutput.ReadToEnd()

            ' Parse the output manually
            Dim lines() As String = output.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            ' Starts at 1 to skip the column header line.
            For i As Integer = 1 To lines.Length - 1
                Dim serial As String = lines(i).Trim()
                serialNumbers.Add(serial)
            Next
        Catch ex As Exception
            Console.WriteLine("Đã cố gắng ko lấy được An error occurred while retrieving HDD serial numbers: " & ex.Message)
        End Try
        Return serialNumbers
    End Function


    ''' <summary>
    ''' Requests a fixed external URL with a 1500 ms timeout; any exception, including a timeout or
    ''' an HTTP error status, is taken as no connection.
    ''' </summary>
    Public Function CheckInternetConnection() As Boolean
        Dim URL As New Uri("http://www.google.com")
        Dim Request As WebRequest = WebRequest.Create(URL)
        Request.Timeout = 1500
        Try
            Dim Response As WebResponse = Request.GetResponse()
            Response.Close()
            Request = Nothing
            Return True
        Catch ex As Exception
            Request = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Hashes the passphrase with MD5 to build a 32-byte key, encrypts the UTF-8 bytes with
    ''' Rijndael in ECB mode with default padding, and returns Base64; any failure returns Nothing.
    ''' </summary>
    Public Function AES_Encrypt(ByVal input As String, Optional ByVal pass As String = MY_KEY) As String
        Dim aesAlg As New System.Security.Cryptography.RijndaelManaged
        Dim Hash_AES As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim encrypted As String = ""
        Try
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            ' The 16-byte hash goes to bytes 0–15 and again to 15–30, so byte 15 ends up as the
            ' hash's first byte and byte 31 stays 0; AES_Decrypt must build the key the same way.
            Array.Copy(temp, 0, hash, 15, 16)
            aesAlg.Key = hash
            aesAlg.Mode = System.Security.Cryptography.CipherMode.ECB
            Dim DESEncrypter As System.Security.Cryptography.ICryptoTransform = aesAlg.CreateEncryptor
            Dim buf As Byte() = System.Text.ASCIIEncoding.UTF8.GetBytes(input)
            encrypted = Convert.ToBase64String(DESEncrypter.TransformFinalBlock(buf, 0, buf.Length))
            Return encrypted
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reverses AES_Encrypt with the same key construction; bad Base64, a different passphrase or a
    ''' padding error returns Nothing.
    ''' </summary>
    Public Function AES_Decrypt(ByVal input As String, Optional ByVal pass As String = MY_KEY) As String
        Dim aesAlg As New System.Security.Cryptography.RijndaelManaged
        Dim Hash_AES As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim decrypted As String = ""
        Try
            Dim hash(31) As Byte
            Dim temp As Byte() = Hash_AES.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(pass))
            Array.Copy(temp, 0, hash, 0, 16)
            Array.Copy(temp, 0, hash, 15, 16)
            aesAlg.Key = hash
            aesAlg.Mode = System.Security.Cryptography.CipherMode.ECB
            Dim DESDecrypter As System.Security.Cryptography.ICryptoTransform = aesAlg.CreateDecryptor
            Dim buf As Byte() = Convert.FromBase64String(input)
            decrypted = System.Text.ASCIIEncoding.UTF8.GetString(DESDecrypter.TransformFinalBlock(buf, 0, buf.Length))
            Return decrypted
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
